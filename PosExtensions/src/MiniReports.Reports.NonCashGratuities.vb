' Builds two printable gratuity reports from ticket transactions: a detail report listing each
' transaction that carries a gratuity, grouped by user with a per-user total, and a summary giving
' one summed amount per user. Both pick their SQL from the managerReport flag. The date-range form
' filters on the ticket timestamp and prints the local date range first, while the manager form
' has no date filter and keeps only unarchived rows. The detail report walks user ids on one
' connection and, for each id, runs a second query on a second connection while the first reader
' is still open.
Imports PosExtensions.Utilities.FormattingExtensions
Imports PosExtensions.Utilities
Imports LormeTia
Imports System.Data.SqlClient
Imports AmigoPos
Imports SettingsHelpers
Imports Microsoft.VisualBasic.[Global]
Imports Microsoft.VisualBasic
Partial Public Class MiniReports


#Region "Cashier Sales and Cashier Sales Detail / Non-Cash Tips and Non-Cash Tips Detail Reports"


    ''' <summary>
    ''' The outer query gives one row per user id that has at least one non-void transaction with a
    ''' gratuity above zero, because it groups by Tickets.UserId. The inner query then lists that
    ''' user's qualifying transactions.
    ''' </summary>
    Public Shared Async Function NonCashGratuitiesDetailReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String,
                                                         strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean,
                                                         miniReportHeaderText As MiniReportHeaderText) As Threading.Tasks.Task(Of MiniReportInfo)
        Try
            Dim sqlStr As String = String.Empty
            Dim strText As String = vbCr
            Dim dblTotalGratuityAmt As Double = 0
            Dim conn As SqlConnection
            Dim drCommand As SqlCommand
            Dim drCashierSales As SqlDataReader
            Dim conn2 As SqlConnection = Nothing
            Dim drCommand2 As SqlCommand
            Dim drCashierSalesDetail As SqlDataReader

            ' Detailed missing waiters
            If managerReport = False Then
                strText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                ' The US-format date strings are concatenated into the SQL text exactly as given,
                ' so they must already be literals the server accepts.
                sqlStr = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                sqlStr &= "Where (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                sqlStr &= "(((Transactions.GratuityAmount)>0) And ((Tickets.Void)=0) "
                sqlStr &= "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"
            Else 'manager reports only: today allowed()
                ' Without a date range, rows are limited by Archived = 0 on both Tickets and
                ' Transactions instead.
                sqlStr = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId WHERE "
                sqlStr &= "(((Transactions.GratuityAmount)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) "
                sqlStr &= "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"
            End If
            conn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Try
                conn.Open()
                drCommand = New SqlCommand(sqlStr, conn)

                ' A second connection is opened because the outer reader keeps conn busy until it
                ' is closed.
                conn2 = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                conn2.Open()
                drCommand2 = New SqlCommand(sqlStr, conn2)
                drCashierSales = Await drCommand.ExecuteReaderAsync()
                If drCashierSales.HasRows = True Then
                    Do While Await drCashierSales.ReadAsync()
                        If managerReport = False Then 'from manager reports we wanna see the waiters that have no tickets
                            sqlStr = "SELECT TransactionTypes.TransactionType, Tickets.UserId, Transactions.GratuityAmount, Transactions.TicketId "
                            sqlStr &= "FROM TransactionTypes INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) "
                            sqlStr &= "ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                            sqlStr &= "Where (Tickets.TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS & ") And "
                            ' The user id from the current outer row is inserted into the inner
                            ' query as text.
                            sqlStr &= "(Tickets.Void=0) And (Transactions.Void=0) And (Tickets.UserId= " & Convert.ToString(drCashierSales.Item("UserId")) & ") And (Transactions.GratuityAmount>0)"
                        Else
                            sqlStr = "SELECT TransactionTypes.TransactionType, Tickets.UserId, Transactions.GratuityAmount, Transactions.TicketId "
                            sqlStr &= "FROM TransactionTypes INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) "
                            sqlStr &= "ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                            sqlStr &= "WHERE (((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) And ((Transactions.Void)=0) "
                            sqlStr &= "And ((Tickets.UserId)= " & Convert.ToString(drCashierSales.Item("UserId")) & ") And ((Transactions.GratuityAmount)>0))"
                        End If
                        drCommand2 = New SqlCommand(sqlStr, conn2)
                        drCashierSalesDetail = Await drCommand2.ExecuteReaderAsync()
                        If drCashierSalesDetail.HasRows = True Then
                            ' The user header appears only when the inner query returns rows. The
                            ' uppercased full name goes on the left and "USER #" with the id goes
                            ' on the right.
                            strText &= MiniReportFormat.ExpandLineRpt("  " & UCase(Await UserFullNameFirstLast(Convert.ToInt32(drCashierSales.Item("UserId")))), "USER #" & Convert.ToString(drCashierSales.Item("UserId"))) & vbCr
                            ' Resetting here makes each TOTAL line cover only the current user's
                            ' transactions.
                            dblTotalGratuityAmt = 0
                            Do While drCashierSalesDetail.Read()
                                Dim transType As String = Await _translations.TranStr(eScreenID.POSPlaceOrder, "Order")
                                ' Each line shows the translated word "Order", the ticket id and
                                ' the translated transaction type, with the amount right-aligned.
                                ' For example, gratuities of 2.00 and 3.50 give a TOTAL of 5.50
                                ' for that user.
                                strText &= MiniReportFormat.ExpandLineRpt("    " & UCase(transType & " " & Convert.ToString(drCashierSalesDetail.Item("TicketId")) & " - " & Await _translations.TranStr(eScreenID.POSPlaceOrder, Convert.ToString(drCashierSalesDetail("TransactionType")))), FormatCurrency(Convert.ToDouble(drCashierSalesDetail.Item("GratuityAmount")), TriState.True)) & vbCr
                                dblTotalGratuityAmt += Convert.ToDouble(drCashierSalesDetail.Item("GratuityAmount"))
                            Loop
                            strText &= MiniReportFormat.ExpandLineRpt("", Await _translations.TranStr(eScreenID.POSPlaceOrder, "TOTAL") & ": " & FormatCurrency(dblTotalGratuityAmt, TriState.True)) & vbCr & vbCr
                        End If
                        ' The inner reader has to be closed before the next outer row, because
                        ' conn2 is reused for the next user's query.
                        drCashierSalesDetail.Close()
                    Loop
                End If
                drCashierSales.Close()
                drCommand.Dispose()
                conn.Close()
                conn.Dispose()
                drCommand2.Dispose()
                conn2.Close()
                conn2.Dispose()
            Finally
                ' This runs even when a query throws, so both connections are released before the
                ' outer Catch logs the error.
                conn.Dispose()
                If conn2 IsNot Nothing Then conn2.Dispose()
            End Try
            strText &= vbCr & vbCr
            ' Sql holds the last query built. That is the final user's detail query, or the outer
            ' user query when no users matched.
            Dim repInfo As New MiniReportInfo With {.Sql = sqlStr, .ReportText = strText}
            Return repInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Summary report: one line per group of user rows, showing the summed gratuity amount from the
    ''' database.
    ''' </summary>
    Public Shared Async Function NonCashGratuitiesReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String,
                                                         strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean,
                                                         miniReportHeaderText As MiniReportHeaderText) As Threading.Tasks.Task(Of MiniReportInfo)
        Try
            Dim sqlStr As String = String.Empty
            Dim strText As String = vbCr

            If managerReport = False Then
                strText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                sqlStr = "SELECT Tickets.UserId, Sum(Transactions.GratuityAmount) AS SumOfGratuityAmount FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                sqlStr &= "Where (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") "
                ' The Void filters sit in HAVING, so they apply after grouping by those same
                ' columns. Because Tickets.Archived is also a grouping column but is not filtered
                ' in this form, a user with both archived and unarchived tickets in range gets one
                ' line for each Archived value.
                sqlStr &= "GROUP BY Tickets.UserId, Tickets.Archived, Tickets.Void, Transactions.Void HAVING (((Sum(Transactions.GratuityAmount))>0)  And "
                sqlStr &= "((Tickets.Void)=0) And ((Transactions.Void)=0));"
            Else 'manager reports only: today allowed()
                sqlStr = "SELECT Tickets.UserId, Sum(Transactions.GratuityAmount) AS SumOfGratuityAmount FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                ' Here Archived = 0 is filtered as well, so each user ends up with at most one
                ' line.
                sqlStr &= "GROUP BY Tickets.UserId, Tickets.Archived, Tickets.Void, Transactions.Void HAVING (((Sum(Transactions.GratuityAmount))>0) And ((Tickets.Archived)=0) And "
                sqlStr &= "((Tickets.Void)=0) And ((Transactions.Void)=0));"
            End If

            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Try
                conn.Open()
                Dim drCommand As New SqlCommand(sqlStr, conn)
                Dim drCashierSales As SqlDataReader = Await drCommand.ExecuteReaderAsync()
                If drCashierSales.HasRows = True Then
                    Do While Await drCashierSales.ReadAsync()
                        ' The left side is the uppercased first-name-and-last-initial form of the
                        ' user. The right side is the summed gratuity formatted as currency, with
                        ' a leading zero forced for amounts under one.
                        strText &= MiniReportFormat.ExpandLineRpt("  " & UCase(Await UserFirstLastInitial(Convert.ToInt32(drCashierSales.Item("UserId")))), FormatCurrency(drCashierSales("SumOfGratuityAmount"), TriState.True)) & vbCr
                    Loop
                End If
                drCashierSales.Close()
                drCommand.Dispose()
                conn.Close()
                conn.Dispose()
            Finally
                conn.Dispose()
            End Try
            ' The returned SQL is the grouped summary query, with any date strings already
            ' embedded.
            Dim repInfo As New MiniReportInfo With {.Sql = sqlStr, .ReportText = strText}
            Return repInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

End Class
