' Sums the payments taken on a server's open tickets, grouped by transaction type, and can also
' list each group. Amounts are net of the card fees stored on each transaction. Void and archived
' tickets and transactions are left out, as are tickets with a nonzero DeliveryStatus. The grand
' total is stored in transactionsTotal, which ServerLiabilityReportInfo subtracts from the orders
' total.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport

    Private Async Function strTransactionDetails(UserId As Integer) As Task(Of String)

        Dim DBConnection As SqlConnection = Nothing
        Dim reader As SqlDataReader = Nothing
        Try
            Dim strSQL As String = String.Empty
            Dim DBCommand As SqlCommand
            Dim intTransactionsTotal As Integer = 0
            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty
            Dim sngAmount As Double = 0

            Dim details = Await MiscUtilities.GetBool("ServerReportTransactionDetails", False)

            strLiabilityTextLog = String.Empty

            ' Returns one row per transaction type: SumOfAmount is Amount minus CreditCardFees
            ' across that type, and TypeCount is how many transactions it holds. For example, two
            ' card payments of 30.00 with 0.90 fees each give 58.20 and a count of 2.
            strSQL = "SELECT Sum(Transactions.Amount-Transactions.CreditCardFees) AS SumOfAmount, Count(Transactions.TransactionTypeId) AS TypeCount, TransactionTypes.TransactionType "
            strSQL = strSQL & "FROM TransactionTypes INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) ON "
            strSQL = strSQL & "TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
            strSQL = strSQL & "Where Tickets.Void=0 And Tickets.DeliveryStatus=0 And Tickets.Archived=0 And Transactions.Void=0 And Transactions.Archived=0 And Tickets.UserId = @UserId"
            strSQL = strSQL & " GROUP BY TransactionTypes.TransactionType;"

            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            DBConnection.Open()
            DBCommand = New SqlCommand(strSQL, DBConnection)
            DBCommand.Parameters.AddWithValue("@UserId", UserId)
            reader = Await DBCommand.ExecuteReaderAsync

            If reader.HasRows Then

                strTemp = strLiabilityTextLog
                strLiabilityTextLog = strTemp & MiniReportFormat.CenterLineRpt("*", 40) & VBNewLine
                strTemp = strLiabilityTextLog
                strLiabilityTextLog = strTemp & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "TRANSACTIONS"), 40) & VBNewLine
                Do While Await reader.ReadAsync
                    ' Counts type groups rather than transactions, so the number in parentheses on
                    ' the total line is the count of distinct types.
                    intTransactionsTotal = intTransactionsTotal + 1
                    sngAmount = sngAmount + reader("SumOfAmount")
                    ' Detail lines depend on the ServerReportTransactionDetails setting; the
                    ' header and the total line print whenever rows exist.
                    If details Then
                        strTemp = strLiabilityTextLog
                        strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt(UCase("   (" & intTransactionsTotal & ") " & reader("TransactionType")) & " (" & reader("TypeCount") & ")", FormatNumber(reader("SumOfAmount"), 2)) & VBNewLine
                    End If
                Loop
                If details Then
                    strTemp = strLiabilityTextLog
                    strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", "---------------") & VBNewLine
                End If
                strTemp = strLiabilityTextLog
                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & " (" & intTransactionsTotal.ToString & ")", FormatNumber(sngAmount, 2)) & VBNewLine & VBNewLine

            End If

            DBCommand.Dispose()
            reader.Close()
            DBConnection.Close()
            DBConnection.Dispose()

            ' Left at 0 when the user has no transactions. It is skipped on an exception, so the
            ' field then keeps its earlier value.
            transactionsTotal = sngAmount

            Return strLiabilityTextLog
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "strTransactionDetails")
            Return String.Empty
        Finally
            ' The Finally block runs after both the normal return and the catch, so the reader and
            ' connection are released on either path.
            If reader IsNot Nothing Then reader.Close()
            If DBConnection IsNot Nothing Then DBConnection.Dispose()
        End Try

    End Function


End Class
