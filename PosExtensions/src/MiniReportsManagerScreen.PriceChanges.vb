' Builds a plain-text price-change report from ticket lines whose charged price differs from the
' original price, on tickets that are neither void nor archived. One query is read row by row, and
' each row adds an order/server/item block with its per-line difference to a running total. After
' the rows, a dashed total section closes the report, or a centred notice is used when no rows
' match. The query text and report text are returned together in a MiniReportInfo, and any
' exception is logged and turns into Nothing.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.TouchPos
Imports GoogleApi
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports PosExtensions.ChargeAccounts
Imports PosExtensions.Common
Imports PosExtensions.Dining
Imports PosExtensions.Touch
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class MiniReportsManagerScreen

#Region "MiniReportInfo Procedures"

#Region "Standard Reports"
    Public Async Function PriceChanges() As Task(Of MiniReportInfo)
        Try
            Dim rep As String = String.Empty
            Dim Itm As String
            Dim sg, sd As Double
            ' sg accumulates the signed total across all rows, and sd holds the current row's
            ' difference, both starting at zero.
            sg = 0
            sd = 0
            Dim reader As SqlDataReader = Nothing
            Dim sql As String = "Select Tickets.TicketId, Tickets.UserId, Tickets.OrderTypeId, TicketDetails.ItemName, TicketDetails.OriginalPrice, TicketDetails.Price, TicketDetails.Quantity "
            sql &= "From Tickets Inner Join TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            ' Only rows where the price was actually changed are returned, so an equal price never
            ' reaches the report.
            sql &= "Where (TicketDetails.OriginalPrice <> TicketDetails.Price) And (Void = 0) And (Tickets.Archived = 0)"

            If vatTax Then
                sql = sql.Replace(" +[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If

            Using sqlConn As New SqlConnection(ConnectionString.ConnString(False))
                sqlConn.Open()
                Dim comm As New SqlClient.SqlCommand(sql, sqlConn)

                reader = Await comm.ExecuteReaderAsync()

                ' HasRows chooses between the detailed listing with a total and the single "no
                ' price changes" line.
                If reader.HasRows Then
                    Do While Await reader.ReadAsync()
                        ' Order type and ticket number
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "ORDER") & "# " & reader("TicketId"), Await _miniReportHelpers.GetOrderTypeNameFromID(CInt(reader("OrderTypeId"))))
                        ' User name section
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "SERVER") & ":", Await MiscUtilities.UserFirstLastInitial(CInt(reader("UserId"))))
                        ' A null item name becomes an empty string, and the name is cut to 20
                        ' characters so the row fits the report width.
                        Itm = DbHelpers.StringOrDefault(reader("ItemName"), String.Empty)
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "ITEM") & ":", Left(Itm, 20))
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "ORIGINAL PRICE") & ":", FormatCurrency(reader("OriginalPrice")))
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "New PRICE") & ":", FormatCurrency(reader("Price")))
                        rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "QUANTITY") & ":", reader("Quantity"))

                        ' A positive difference means the price was lowered: an original of 5.00,
                        ' a new price of 4.00 and a quantity of 3 give 3.00.
                        sd = (reader("OriginalPrice") - reader("Price")) * reader("Quantity")
                        sg += sd
                        ' A lowered price (sd 3.00) prints as "- 3.00", while a raise or a zero
                        ' quantity prints as "+" with the absolute amount.
                        If sd > 0 Then
                            rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "DIFFERENCE") & ":", "- " & FormatCurrency(Math.Abs(sd))) & vbCrLf
                        Else
                            rep &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "DIFFERENCE") & ":", "+ " & FormatCurrency(Math.Abs(sd))) & vbCrLf
                        End If
                    Loop

                    rep &= vbCrLf & DashedLineRpt() & vbCrLf

                    ' The same sign rule is applied to the net total, so mixed raises and cuts
                    ' show only their combined direction.
                    If sg > 0 Then
                        rep &= ExpandLineRpt("     " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "TOTAL DIFFERENCE"), "- " & FormatCurrency(Math.Abs(sg))) & vbCrLf
                    Else
                        rep &= ExpandLineRpt("     " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "TOTAL DIFFERENCE"), "+ " & FormatCurrency(Math.Abs(sg))) & vbCrLf
                    End If

                    rep &= DashedLineRpt() & vbCrLf
                Else
                    ' The notice is centred within 40 characters.
                    rep &= vbCr & CenterLineRpt(Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "NO PRICE CHANGES FOUND"), 40)
                End If

                reader.Close()
                comm.Dispose()
                sqlConn.Close()
                sqlConn.Dispose()
            End Using

            rep &= vbCr

            ' The SQL is returned alongside the text, so the caller receives the exact query
            ' behind the report.
            Return New MiniReportInfo With
                {
                .Sql = sql,
                .ReportText = rep
                           }
        Catch Ex As Exception
            ' After logging, callers get Nothing rather than an exception and must check for it.
            ErrorLog.WriteErrorLog(Ex)
            Return Nothing
        End Try
    End Function

#End Region

#End Region

End Class
