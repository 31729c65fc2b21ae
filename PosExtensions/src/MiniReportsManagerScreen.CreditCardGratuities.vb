' Builds a plain-text gratuity report grouped by user and returns it with the SQL it ran. A header
' query finds the users who have gratuities on tickets and transactions that are neither archived
' nor voided. For each of those users, a detail query sums the gratuity per transaction and
' ticket. The method appends one line per positive sum, then a total line and a dotted separator.
' CreditCardHelpers.ccMethod decides whether both queries read CreditCardTransactions.Gratuity or
' Transactions.GratuityAmount.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Enums
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Partial Public Class MiniReportsManagerScreen

    ''' <summary>
    ''' Produces a MiniReportInfo holding the text and the last SQL string built, or Nothing after
    ''' the exception is logged.
    ''' </summary>
    Public Async Function CreditCardGratuitiesReport() As Task(Of MiniReportInfo)

        Dim CCGrat As SqlDataReader = Nothing
        Dim HdrDR As SqlDataReader = Nothing
        Dim CnGs As SqlConnection = Nothing
        Dim CnGsHdr As SqlConnection = Nothing
        Dim i_Sql As String

        Try
            Dim ReportText As String = String.Empty

            ' The same ccMethod test is repeated inside the loop, so the header and detail queries
            ' always read the same table.
            If CreditCardHelpers.ccMethod <> tCCProcessingMethod.ccNone Then
                i_Sql = "SELECT Tickets.UserId FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId WHERE "
                i_Sql = i_Sql & "(((CreditCardTransactions.Gratuity)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((CreditCardTransactions.Archived)=0) "
                i_Sql = i_Sql & "And ((CreditCardTransactions.Void)=0)) GROUP BY Tickets.UserId;"
            Else
                i_Sql = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId WHERE "
                i_Sql = i_Sql & "(((Transactions.GratuityAmount)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) And  "
                i_Sql = i_Sql & "(TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) "
                i_Sql = i_Sql & "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"
            End If

            ' Two connections are needed because the header reader stays open while each detail
            ' reader runs, and a SqlConnection allows only one open reader unless multiple active
            ' result sets are enabled.
            CnGsHdr = New SqlConnection(ConnString(False))
            CnGs = New SqlConnection(ConnString(False))
            CnGsHdr.Open()
            CnGs.Open()
            Dim CGCmd As New SqlCommand(i_Sql, CnGsHdr)
            HdrDR = Await CGCmd.ExecuteReaderAsync
            If HdrDR.HasRows Then
                ' Each header row is one distinct UserId, because the header query groups by
                ' UserId.
                While Await HdrDR.ReadAsync
                    If CreditCardHelpers.ccMethod <> tCCProcessingMethod.ccNone Then
                        i_Sql = "SELECT CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Sum(CreditCardTransactions.Gratuity) AS SumOfGratuity, Tickets.TicketId "
                        i_Sql = i_Sql & "FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId "
                        ' This detail filter accepts TransactionTypeId 1 or 4, while the header
                        ' query has no type filter. A user can therefore be listed by the header
                        ' yet get no detail rows, and then prints nothing.
                        i_Sql += "Where (TransactionTypeId = 1 Or TransactionTypeId=4) And (((Tickets.Archived) = 0) And ((Tickets.Void) = 0) And ((CreditCardTransactions.Archived) = 0) And ((CreditCardTransactions.Void) = 0) And ((Tickets.UserId) = " & HdrDR.Item("UserId") & ")) "
                        i_Sql = i_Sql & "GROUP BY CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Tickets.TicketId;"
                    Else
                        i_Sql = "SELECT Transactions.TransactionId, Sum(Transactions.GratuityAmount) AS SumOfGratuity, Tickets.TicketId "
                        i_Sql = i_Sql & "FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                        i_Sql += "Where (((Tickets.Archived) = 0) And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) And ((Tickets.Void) = 0) And ((Transactions.Archived) = 0) And ((Transactions.Void) = 0) And ((Tickets.UserId) = " & HdrDR.Item("UserId") & ")) "
                        i_Sql = i_Sql & "GROUP BY Transactions.TransactionId, Tickets.TicketId;"
                    End If
                    ' The detail reader runs on CnGs so it does not clash with HdrDR, which is
                    ' still open on CnGsHdr.
                    CCGrat = Await New SqlCommand(i_Sql, CnGs).ExecuteReaderAsync
                    If CCGrat.HasRows Then
                        ' The user heading is written only when the detail query returned rows.
                        ReportText = ReportText & MiniReportFormat.ExpandLineRpt(" " & " " & UCase(Await PosExtensions.Utilities.MiscUtilities.UserFullNameFirstLast(HdrDR.Item("UserId"))), Await _translations.TranStr(eScreenID.MiniReports, "USER") & " #" & HdrDR.Item("UserId")) & ControlChars.NewLine

                        Dim TotalGratuity As Double = 0

                        While CCGrat.Read
                            ' Rows whose sum is zero or negative print nothing and add nothing to
                            ' the total.
                            If CCGrat.Item("SumOfGratuity") > 0 Then
                                If CreditCardHelpers.ccMethod <> tCCProcessingMethod.ccNone Then
                                    ReportText = ReportText & MiniReportFormat.ExpandLineRpt(" " & " " & Await _translations.TranStr(eScreenID.MiniReports, "ORDER") & " #" & CCGrat.Item("TicketId") & "    " & Await _translations.TranStr(eScreenID.MiniReports, "TID") & " #" & CCGrat.Item("TransactionId"), FormatCurrency(CCGrat.Item("SumOfGratuity"))) & ControlChars.NewLine
                                Else
                                    ReportText = ReportText & MiniReportFormat.ExpandLineRpt(" " & " " & Await _translations.TranStr(eScreenID.MiniReports, "ORDER") & " #" & CCGrat.Item("TicketId") & "    " & Await _translations.TranStr(eScreenID.MiniReports, "TID") & " #" & CCGrat.Item("TransactionId"), FormatCurrency(CCGrat.Item("SumOfGratuity"))) & ControlChars.NewLine
                                End If

                                ' For example, sums of 3.50 and 2.00 print two lines and bring
                                ' TotalGratuity to 5.50 for the TOTAL line.
                                TotalGratuity += CCGrat.Item("SumOfGratuity")
                            End If
                        End While

                        ' If every row for the user is zero or negative, the heading still appears
                        ' but no total line follows it.
                        If TotalGratuity > 0 Then
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(String.Empty, "________") & ControlChars.NewLine
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(" ", "TOTAL: " & FormatCurrency(TotalGratuity)) & ControlChars.NewLine
                        End If
                    End If
                    ' The separator depends on HasRows, not on the total, so it follows every
                    ' printed heading.
                    If CCGrat.HasRows Then
                        ReportText = ReportText & MiniReportFormat.CenterLineRpt("....................................", 40) & ControlChars.NewLine
                    End If
                    ' CCGrat is reused for each user, so each reader must be closed here. Finally
                    ' only disposes the last one.
                    CCGrat.Close()
                    CCGrat.Dispose()
                End While
            End If

            HdrDR.Close()
            CGCmd.Dispose()
            CnGsHdr.Close()
            CnGsHdr.Dispose()
            CnGs.Close()
            CnGs.Dispose()

            ReportText = ReportText & ControlChars.Cr & ControlChars.NewLine
            ' After the loop, i_Sql holds the last user's detail query, or the header query if no
            ' users were found.
            Return New MiniReportInfo With {.Sql = i_Sql, .ReportText = ReportText}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally
            ' These calls repeat the explicit cleanup above and also release everything when an
            ' exception skipped that cleanup.
            CCGrat?.Dispose()
            HdrDR?.Dispose()
            CnGs?.Dispose()
            CnGsHdr?.Dispose()
        End Try

    End Function

End Class
