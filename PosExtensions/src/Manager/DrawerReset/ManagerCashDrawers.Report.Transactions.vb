' Builds two sections of a 40-column cash drawer report from SQL Server rows for one cash drawer
' on one terminal. Both queries count only transactions that are not archived, not voided and not
' yet drawer-reset. The summary function groups those rows by transaction type and prints a count
' and a currency total for each type. The detail function prints one block per transaction. Both
' translate their headings through _translations, lay out lines with MiniReportFormat, and return
' an empty string when no rows match or when an exception is logged.
Imports System.Data.SqlClient

Namespace Manager.DrawerReset
Partial Public Class ManagerCashDrawers

#Region "Reports"

    ''' <summary>
    ''' Called once with cashOnly True and once with False, it splits the matching rows into two
    ''' disjoint sections: transaction type id 1 alone, or every other type.
    ''' </summary>
    Private Shared Async Function DrawerTransactionsSummaryReport(cashDrawerId As Integer, posStationId As Integer, cashOnly As Boolean) As Task(Of String)
        Try
            Dim reportText As String = String.Empty

            Dim qrytxt As String = "SELECT Count(Transactions.TransactionId) AS CountOfTxID, Transactions.TransactionTypeId, TransactionTypes.TransactionType, Sum(Transactions.Amount) AS SumOfTxAmount "
            qrytxt &= "FROM TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
            ' The operator comes from cashOnly: True produces "TransactionTypeId) =1" and False
            ' produces "TransactionTypeId) <>1". The other filters are identical in both forms.
            qrytxt &= "Where (((Transactions.Archived) = 0) And ((Transactions.TransactionTypeId) " & If(cashOnly, "=", "<>") & "1) And ((Transactions.DrawerReset) = 0) "
            qrytxt &= "And ((Transactions.Void) = 0) And ((Transactions.CashDrawerId) = " & cashDrawerId & ") " &
                      "And ((Transactions.TerminalId) = " & posStationId & ")) " &
                      "GROUP BY Transactions.TransactionTypeId, TransactionTypes.TransactionType;"

            Using Connection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Connection.Open()

                Dim Cmd As New SqlCommand(qrytxt, Connection)
                Using SqlRd As SqlDataReader = Await Cmd.ExecuteReaderAsync

                    ' When nothing matches, no heading is written and the caller receives an empty
                    ' string, so the section disappears from the report.
                    If SqlRd.HasRows Then
                        Dim text As String
                        ' The type 1 heading carries a "(+)" mark. The other heading adds a second
                        ' translated line saying these amounts do not affect the drawer count.
                        If cashOnly Then
                            text = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "TRANSACTIONS SUMMARY")
                            reportText &= vbCr & MiniReportFormat.CenterLineRpt(text & " (+)", 40) & vbCr
                        Else
                            text = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "OTHER TRANSACTIONS SUMMARY")
                            reportText &= vbCr & MiniReportFormat.CenterLineRpt(text, 40)

                            text = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "DOES NOT AFFECT DRAWER COUNT")
                            reportText &= vbCr & MiniReportFormat.CenterLineRpt("(" & text & ")", 40) & vbCr
                        End If

                        While Await SqlRd.ReadAsync

                            ' Each group becomes one line: the type name with its row count in
                            ' parentheses on the left, and the summed amount on the right. For
                            ' example, three rows totalling 25.5 print as "   Name(3)" beside 25.5
                            ' formatted as currency in the current culture.
                            reportText &= MiniReportFormat.ExpandLineRpt(
                                            "   " & SqlRd("TransactionType") & "(" & SqlRd("CountOfTxID") & ")", Microsoft.VisualBasic.Strings.FormatCurrency(SqlRd("SumOfTxAmount"))) & vbCr

                            ' Only the group with type id 2 gets an extra translated note,
                            ' centered beneath its line.
                            If SqlRd("TransactionTypeId") = 2 Then
                                Dim text2 As String = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "CC TIPS NOT INCLUDED")
                                reportText &= MiniReportFormat.CenterLineRpt("(" & text2 & ")", 40) & vbCr
                            End If
                        End While

                        ' The closing dashed line is written only for a section that has rows.
                        reportText &= MiniReportFormat.DashedLineRpt() & vbCr
                    End If

                    Cmd.Dispose()
                    SqlRd.Close()
                End Using
                Connection.Close()
                Connection.Dispose()
            End Using

            Return reportText

        Catch ex As Exception
            ' Failures are logged and swallowed, so a failed query drops this section without
            ' stopping the rest of the report.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The inner joins to Tickets, OrderTypes and Users leave out any transaction with no matching
    ''' ticket, order type or user. Such a transaction can appear in the summary totals but not in
    ''' this detail list.
    ''' </summary>
    Private Shared Async Function DrawerTransactionsDetailReport(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)
        Try
            _settleScreenClasses.TransactionTypesList(False, False, False)
            Dim reportText As String = String.Empty

            Dim qrytxt As String = "SELECT Transactions.TransactionId,Transactions.TimeDateStamp, "
            qrytxt &= "Transactions.Amount, TransactionTypes.TransactionType, Transactions.TicketId, "
            ' Cashier is built as first name, a space, and last name.
            qrytxt &= "Users.FirstName +N' ' + Users.LastName As Cashier, OrderTypes.OrderType "
            qrytxt &= "FROM Transactions INNER JOIN "
            qrytxt &= "TransactionTypes ON Transactions.TransactionTypeId = "
            qrytxt &= "TransactionTypes.TransactionTypeId INNER JOIN "
            qrytxt &= "Tickets ON Transactions.TicketID = Tickets.TicketId INNER JOIN "
            qrytxt &= "OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId INNER JOIN "
            ' The cashier shown is the user who took the transaction.
            qrytxt &= "Users ON Transactions.UserId = Users.UserId "
            qrytxt &= "WHERE Transactions.Void = 0 AND Transactions.Archived = 0 "
            qrytxt &= "AND Transactions.DrawerReset = 0 "
            qrytxt &= "And Transactions.CashDrawerId = " & cashDrawerId
            qrytxt &= "And Transactions.TerminalId = " & posStationId

            Using Connection As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Connection.Open()

                Dim Cmd As New SqlCommand(qrytxt, Connection)
                Using SqlRd As SqlDataReader = Await Cmd.ExecuteReaderAsync

                    If SqlRd.HasRows Then
                        Dim text As String = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "TRANSACTION DETAILS")
                        reportText &= vbCr & MiniReportFormat.CenterLineRpt(text, 40) & vbCr

                        While Await SqlRd.ReadAsync
                            ' Each transaction prints four lines: the timestamp with the cashier,
                            ' the order number with the order type, the transaction type with the
                            ' currency amount, and a centered "-" separator.
                            reportText &= MiniReportFormat.ExpandLineRpt("   " + SqlRd("TimeDateStamp"), SqlRd("Cashier")) & vbCr
                            text = Await _translations.TranStr(LormeTia.Enums.eScreenID.Main, "ORDER")
                            reportText &= MiniReportFormat.ExpandLineRpt("   " & text & " #" & SqlRd("TicketId"), SqlRd("OrderType")) & vbCr

                            reportText &= MiniReportFormat.ExpandLineRpt("   " + SqlRd("TransactionType"), Microsoft.VisualBasic.Strings.FormatCurrency(SqlRd("Amount"))) & vbCr
                            reportText &= MiniReportFormat.CenterLineRpt("-", 40) & vbCr
                        End While

                        reportText &= MiniReportFormat.DashedLineRpt() & vbCr
                    End If

                    Cmd.Dispose()
                    SqlRd.Close()
                End Using
                Connection.Close()
                Connection.Dispose()
            End Using

            Return reportText

        Catch ex As Exception
            ' As in the summary, an error is logged and an empty section is returned instead of
            ' being raised.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

#End Region

End Class
End Namespace
