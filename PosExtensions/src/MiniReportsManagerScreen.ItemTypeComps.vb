' Builds a plain-text comps report that groups sold items by item type. One connection streams the
' item type ids. A second connection runs an aggregate query for each type over details from
' tickets that are not archived or voided, have a positive price and have status 4. Each type that
' has rows gets a translated, centred heading, one line per item name and a subtotal. The
' subtotals add up to a grand total. Any exception is logged and the function returns Nothing.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class MiniReportsManagerScreen

    Public Async Function CompsByItemType() As Task(Of MiniReportInfo)
        Dim sqlConn As SqlConnection = Nothing
        ' A second connection is needed because masterdr keeps sqlConn busy while each per-type
        ' reader runs.
        Dim sqlConn2 As SqlConnection = Nothing
        Try
            Dim cmd2 As New SqlCommand
            Dim strLine As String = String.Empty
            Dim total As Double = 0
            Dim strSql As String = "Select ItemTypeId From ItemTypes Order By ItemTypeId Asc"
            sqlConn = New SqlConnection(ConnectionString.ConnString(False))
            sqlConn.Open()
            sqlConn2 = New SqlConnection(ConnectionString.ConnString(False))
            sqlConn2.Open()
            Dim cmd As New SqlCommand(strSql, sqlConn)

            Dim masterdr As SqlDataReader = Await cmd.ExecuteReaderAsync
            If masterdr.HasRows Then
                Do While Await masterdr.ReadAsync
                    strSql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity As Float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN "
                    strSql &= "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) "
                    ' Only the outer row's type id changes between passes. Rows are grouped by
                    ' item name and sorted by it, with price times quantity summed.
                    strSql += "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId = 4) And ((TicketDetails.ItemTypeId) = " & masterdr("ItemTypeId") & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                    strSql = strSql.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")
                    cmd2 = New SqlCommand(strSql, sqlConn2)
                    Dim dr As SqlDataReader = Await cmd2.ExecuteReaderAsync
                    If dr.HasRows Then
                        Dim x As Integer = 0
                        Dim currentTotal As Double = 0
                        Do While dr.Read
                            x += 1
                            currentTotal += dr("SumOfPrice")
                            ' The heading is written only on the first row, so a type with no
                            ' matching details prints nothing at all.
                            If x = 1 Then
                                strLine &= vbCr & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(eScreenID.CompsScreen, UCase(ItemTypeToString(CInt(masterdr("ItemTypeId"))))), 40) & vbCrLf
                            End If
                            ' The name is left-trimmed, stripped of asterisks and cut to 14
                            ' characters, e.g. "  *Burger Deluxe Combo" becomes "Burger Deluxe ".
                            strLine &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Left(LTrim(dr("ItemName")).Replace("*", String.Empty), 14) & " (" & FormatNumber(dr("CountOfItemName"), 2) & ")", FormatCurrency(dr("SumOfPrice"), , , , ) & "") & vbCrLf
                        Loop
                        total += currentTotal
                        strLine &= MiniReportFormat.ExpandLineRpt(" ", "__________") & vbCrLf
                        strLine &= MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(currentTotal, , , , ) & "") & vbCrLf
                    End If
                    dr.Close()
                Loop
            End If
            masterdr.Close()

            cmd.Dispose()
            cmd2.Dispose()

            sqlConn2.Close()
            sqlConn2.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            ' With no matching rows the total stays 0, and the report holds only the closing line
            ' breaks.
            If total > 0 Then
                strLine &= vbCrLf & MiniReportFormat.DashedLineRpt() & vbCrLf

                strLine &= MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.CompsScreen, "REPORT TOTAL"), FormatCurrency(total, , , , ) & "") & vbCrLf
            End If

            strLine &= vbCr & vbCrLf

            ' Sql holds the last query built: the final type's aggregate, or the type-list query
            ' if no types were read.
            Return New MiniReportInfo With {.Sql = strSql, .ReportText = strLine}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally
            ' Disposes again on the exception path; the null checks cover a failure before either
            ' connection was created.
            sqlConn2?.Dispose()
            sqlConn?.Dispose()
        End Try
    End Function


End Class
