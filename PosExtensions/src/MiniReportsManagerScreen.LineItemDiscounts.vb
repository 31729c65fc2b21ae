' Builds a plain-text report of line-item discounts on open tickets by joining Tickets with
' TicketDetails and reading each discounted line. Each row becomes a block of label and value
' lines: order and order type, server, item, discount type, the percentage for percent discounts,
' and the amount. Labels are translated per call, and amounts are summed into a report total
' framed by dashed lines. The query text and the report come back together in a MiniReportInfo.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Partial Public Class MiniReportsManagerScreen

    ''' <summary>
    ''' Any exception during the query or formatting is logged and the function returns Nothing, so
    ''' callers must check for it.
    ''' </summary>
    Public Async Function LineItemDiscounts() As Task(Of MiniReportInfo)
        Try
            ' The 0.0 literal makes this a Double, so each reader amount is converted as it is
            ' added; amounts 2.50 and 1.25 give 3.75.
            Dim lineItemDiscountsTotal = 0.0
            Dim itemName As String
            Dim reader As SqlDataReader
            Dim rTxt = String.Empty
            Dim sQl As String = "Select Tickets.TicketId, Tickets.UserId, Tickets.OrderTypeId, TicketDetails.ItemName, TicketDetails.LineItemDiscountAmount, TicketDetails.LineItemDiscountValue, TicketDetails.LineItemDiscountType "
            sQl = sQl + "From Tickets Inner Join TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            ' Only lines with a positive discount value on tickets that are neither voided nor
            ' archived are read.
            sQl = sQl + "Where (TicketDetails.LineItemDiscountValue > 0) And (Void = 0) And (Tickets.Archived = 0)"
            If vatTax Then sQl = sQl.Replace(" +[Tax1]+[Tax2]+[Tax3]", String.Empty)
            Using SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                SqlConnection.Open()
                Dim SqlCommand = New SqlCommand(sQl, SqlConnection)
                reader = Await SqlCommand.ExecuteReaderAsync()
                ' With no rows, the report is a single "none found" line centered in 40 characters
                ' instead of a listing.
                If reader.HasRows Then
                    Do While Await reader.ReadAsync()
                        lineItemDiscountsTotal += reader.Item("LineItemDiscountAmount")
                        rTxt = rTxt &
                                        vbCr &
                                        MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "ORDER") & "# " & reader.Item("TicketId"), Await _miniReportHelpers.GetOrderTypeNameFromID(reader.Item("OrderTypeId")))
                        rTxt = rTxt & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "SERVER") & ":", Await MiscUtilities.UserFirstLastInitial(reader.Item("UserId")))
                        ' A null item name becomes an empty string, and the next line shows at
                        ' most its first 20 characters.
                        itemName = DbHelpers.StringOrDefault(reader.Item("ItemName"), String.Empty)
                        rTxt = rTxt & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "ITEM") & ":", Left(itemName, 20))
                        rTxt = rTxt &
                                       vbCr &
                                       MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "TYPE") & ":", If(reader.Item("LineItemDiscountType") = 1, Await _translations.TranStr(eScreenID.Orders, "PERCENT"), Await _translations.TranStr(eScreenID.Orders, "FIXED")))
                        ' Type 1 is treated as a percentage; any other type prints as fixed and
                        ' has no value row, only the amount.
                        If reader.Item("LineItemDiscountType") = 1 Then
                            rTxt = rTxt & vbCr &
                                            MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "VALUE") & ":", reader.Item("LineItemDiscountValue").ToString & "%")
                        End If
                        ' The blank line after each amount separates one discount block from the
                        ' next.
                        rTxt = rTxt & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "AMOUNT") & ":", FormatCurrency(reader.Item("LineItemDiscountAmount"))) & vbCr & vbLf
                    Loop
                    ' The total block appears only when the sum is positive, so a listing whose
                    ' amounts sum to zero has no total.
                    If lineItemDiscountsTotal > 0.0 Then
                        rTxt = rTxt & vbCr & vbLf & MiniReportFormat.DashedLineRpt() & vbCr & vbLf
                        rTxt = rTxt & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Orders, "REPORT TOTAL"), FormatCurrency(lineItemDiscountsTotal)) & vbCr & vbLf
                        rTxt = rTxt & MiniReportFormat.DashedLineRpt() & vbCr & vbLf
                    End If
                Else
                    rTxt = rTxt & vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.Orders, "NO LINE ITEM DISCOUNTS FOUND"), 40)
                End If
                reader.Close()
                SqlCommand.Dispose()
                SqlConnection.Close()
                SqlConnection.Dispose()
            End Using
            rTxt = rTxt & vbCr
            ' The SQL is returned with the text so the caller has both.
            Return New MiniReportInfo With {.Sql = sQl, .ReportText = rTxt}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
