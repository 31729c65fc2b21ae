' Builds two plain-text mini reports for the MiniReportsManagerScreen partial class. Each report
' runs one fixed SQL query, reads the rows asynchronously and appends formatted lines to a string.
' NonCashGratuitiesReport totals gratuity per user on live tickets, and PreAuthReport lists card
' transactions of type id 4 that mPreAuths does not report as closed. Both open their own
' connection and return the SQL text with the report text in a MiniReportInfo. On any exception
' they log it and return Nothing, so callers must expect a Nothing result.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.PosEntities
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports PosExtensionsStandard
Imports PosExtensions.EntityExtensions
Imports PosExtensions.Utilities

Partial Public Class MiniReportsManagerScreen

    Public Async Function NonCashGratuitiesReport() As Task(Of MiniReportInfo)
        Try
            Dim strSQL As String = String.Empty
            ' The report starts with a newline, so the first user line is separated from whatever
            ' precedes it.
            Dim strReportText As String = Environment.NewLine
            strSQL = "SELECT Tickets.UserId, Sum(Transactions.GratuityAmount) AS SumOfGratuityAmount FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
            ' Archived and both Void flags are grouped and then filtered in HAVING, so only the
            ' group with all three at 0 survives and each user yields at most one row. The total
            ' must also exceed 0, so users without gratuity are left out.
            strSQL = strSQL & "GROUP BY Tickets.UserId, Tickets.Archived, Tickets.Void, Transactions.Void HAVING (((Sum(Transactions.GratuityAmount))>0) And ((Tickets.Archived)=0) And "
            strSQL = strSQL & "((Tickets.Void)=0) And ((Transactions.Void)=0));"

            Using Conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Conn.Open()
                Const EmpInitColSpacing = 2
                Using Cmd As New SqlClient.SqlCommand(strSQL, Conn), rdr = Await Cmd.ExecuteReaderAsync
                    ' With no rows the report is only the leading newline, and no "none" message
                    ' is added here.
                    If rdr.HasRows Then
                        Do While Await rdr.ReadAsync
                            Dim UserId As Integer = rdr("UserId")
                            ' The initials lookup is awaited once per row while the reader is
                            ' still open.
                            Dim sEmpInitial = Await Utilities.MiscUtilities.UserFirstLastInitial(UserId)
                            strReportText &= MiniReportFormat.ExpandLineRpt(
                        Space(EmpInitColSpacing) & UCase(sEmpInitial),
                        FormatCurrency(rdr("SumOfGratuityAmount"))) & Environment.NewLine
                        Loop
                    End If
                    rdr.Close()
                End Using
                Conn.Close()
            End Using


            Return New MiniReportInfo With {.Sql = strSQL, .ReportText = strReportText}
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failure is signalled only by Nothing after the exception is logged.
            Return Nothing
        End Try
    End Function

    Public Async Function PreAuthReport() As Task(Of MiniReportInfo)
        Try
            Dim rptResults As String = String.Empty
            Dim anyPreAuths = False
            Dim strSQL = "SELECT CreditCardTransactions.TicketId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, "
            strSQL = strSQL & "CreditCardTransactions.TransactionId, CreditCardTransactions.TxAmount "
            strSQL = strSQL & "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = "
            strSQL = strSQL & "CreditCardTransactions.TransactionTypeId "
            ' Only rows with transaction type id 4 that are neither archived nor voided are
            ' selected, and the joined type row supplies the abbreviation printed next to the
            ' issuer.
            strSQL = strSQL & "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And CreditCardTransactions.TransactionTypeId = 4 ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
            strSQL = strSQL & "CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TroutD;"
            Using Conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Conn.Open()
                Using Cmd As New SqlClient.SqlCommand(strSQL, Conn)
                    Using rdr = Await Cmd.ExecuteReaderAsync
                        If rdr.HasRows Then
                            Do While Await rdr.ReadAsync
                                ' Each row is checked against mPreAuths by TransactionId, and only
                                ' transactions not closed are printed. Each one becomes an
                                ' order/issuer line and an indented transaction/amount line,
                                ' followed by a blank line.
                                If Await mPreAuths.PreAuthClosed(rdr("TransactionId")) = False Then
                                    anyPreAuths = True
                                    rptResults &= vbCr & MiniReportFormat.ExpandLineRpt(Space(1) & Await _translations.TranStr(eScreenID.MiniReports, "Order") & Space(1) & rdr("TicketId"),
                                                                                 UCase(rdr("CardIssuer")) & "-" & rdr("CCTransactionTypeAbb")) & vbCrLf
                                    rptResults &= MiniReportFormat.ExpandLineRpt(Space(2) & ">Transaction #" & rdr("TransactionId"),
                                                                         FormatCurrency(rdr("TxAmount"))) & vbCrLf & vbCrLf
                                End If
                            Loop
                            ' Rows existed but every one was closed, so the same centred message
                            ' as the no-rows case is appended.
                            If anyPreAuths = False Then rptResults &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReports, "NO OPEN PREAUTHS"), 40)
                        Else
                            rptResults &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReports, "NO OPEN PREAUTHS"), 40)
                        End If
                        rdr.Close()
                    End Using
                End Using
                Conn.Close()
            End Using
            ' Trailing line breaks close the report on both the listed and the empty path.
            rptResults &= vbCr & vbCrLf
            Return New MiniReportInfo With {.Sql = strSQL, .ReportText = rptResults}
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
