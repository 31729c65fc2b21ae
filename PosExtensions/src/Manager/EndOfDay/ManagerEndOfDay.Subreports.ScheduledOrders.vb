' Builds the scheduled-orders section of the end-of-day text report. It reads each ticket flagged
' as a delayed order, looks up that ticket's total (with or without VAT, depending on the flag),
' and appends one formatted line per ticket. A separator and a grand total follow the lines.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Drawing.Printing

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    Private Shared Async Function ScheduledOrdersReport(vatTax As Boolean) As Task(Of String)

        Try

            Dim rStr As String = String.Empty

            Dim dOrders As Double = 0

            Dim sql As String

            ' The query keeps only tickets that are not void, not archived, not settled, and have
            ' a nonzero DelayOrder.
            sql = "SELECT TicketId, DelayOrderDateTime " & _
                  "FROM Tickets " & _
                  "WHERE (Tickets.Void=0) " & _
                  "AND (Tickets.Archived=0) " & _
                  "And (Tickets.DelayOrder<>0 And Tickets.Settled=0) " 
                   
            Using DbConn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                DbConn.Open()
                Dim MyCommand = New SqlClient.SqlCommand(sql, DbConn)
                Dim MyReader As SqlClient.SqlDataReader = Await MyCommand.ExecuteReaderAsync

                ' When no rows match, the section stays an empty string, so neither a header nor a
                ' total is printed.
                If MyReader.HasRows() Then

                    Dim OrderSection As String = rStr
                    Dim TitleStr As String

                    TitleStr = Await _translations.TranStr(eScreenID.General, "SCHEDULED ORDERS SUMMARY")
                    ' The count in the header comes from a separate EndOfDayScheduledOrdersCount
                    ' call, not from the rows read here.
                    rStr = OrderSection & vbCr & _
                            MiniReportFormat.SubreportHeader(TitleStr & " (" & CStr(Await EndOfDayScheduledOrdersCount()) & ")") & vbCr
                    OrderSection = Nothing
                    TitleStr = Nothing

                    Dim sDate As String

                    Dim amt As Double

                    Do While Await MyReader.ReadAsync()

                        ' The date is padded to 10 characters so the time values line up in one
                        ' column.
                        sDate = PadChars(CDate(MyReader.Item("DelayOrderDateTime")).ToShortDateString, 10) & " " & CDate(MyReader.Item("DelayOrderDateTime")).ToShortTimeString()
                        ' Each row makes its own awaited total lookup, and dOrders accumulates
                        ' these totals for the footer.
                        amt = Await OrderFunctions.GetTicketTotal(Convert.ToInt32(MyReader.Item("TicketId")), vatTax)
                        dOrders = dOrders + amt
                        rStr = rStr & _
                                MiniReportFormat.ExpandLineRpt("   #" & Convert.ToString(MyReader.Item("TicketId")) & " " & sDate, Microsoft.VisualBasic.Strings.FormatCurrency(amt)) & vbCr

                    Loop

                    rStr = rStr & _
                            MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                    rStr = rStr & _
                            MiniReportFormat.ExpandLineRpt(String.Empty, Microsoft.VisualBasic.Strings.FormatCurrency(dOrders))
                    rStr = rStr & vbCr

                End If

                MyCommand.Dispose()
                MyReader.Close()
                DbConn.Close()
                DbConn.Dispose()
            End Using

            Return rStr

        Catch ex As Exception
            ' On any exception the error is logged and an empty string is returned, which drops
            ' the section.
            ErrorLog.WriteErrorLog(ex, "ScheduledOrdersReport")
            Return String.Empty
        End Try

    End Function


End Class

End Namespace
