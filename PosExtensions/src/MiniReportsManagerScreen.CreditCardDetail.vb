' Builds the credit card detail mini report by taking the credit card totals report text and
' appending per-transaction lines read from the database. A query on rows that are neither
' archived nor void is chosen by ccMethod(). A nonzero value joins CreditCardTransactions to
' CreditCardTransactionTypes, and zero reads the Transactions table. Each row becomes two or four
' fixed-layout lines through ExpandLineRpt, with labels translated by TranStr. The method returns
' a MiniReportInfo holding the detail query and the full text. On any exception it logs the error
' and returns Nothing.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.CreditCardHelpers
Imports PosExtensions._translations
Imports PosExtensions._miniReportHelpers
Imports PosExtensions.Enums
Imports PosExtensions.ModulesBase
Imports PosExtensions.ReportSupport
Imports PosExtensions.MiniReportGeneration
Imports SettingsHelpers


Partial Public Class MiniReportsManagerScreen

    Public Async Function CreditCardDetailReport() As Task(Of MiniReportInfo)
        Try
            Dim tempO As String = String.Empty

            ' The totals report is awaited first, so its text always heads the output. If it
            ' returns Nothing, reading ReportText throws, and the method then returns Nothing
            ' through the Catch.
            Dim totalsRep As MiniReportInfo = Await CreditCardTotalsReport()
            tempO &= totalsRep.ReportText

            Dim sql As String
            ' ccMethod() is checked again for each row below. Both checks must agree, because the
            ' two query shapes return different column names.
            If ccMethod() <> 0 Then
                If ccMethod() = tCCProcessingMethod.ccDatacap Then
                    ' Ordering by TransactionId, then TicketId, prints the lines in transaction
                    ' sequence.
                    sql = "SELECT CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
                    sql &= "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
                    sql &= "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And (TransactionTypeId=1 Or TransactionTypeId=5) "
                    sql &= "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
                    sql &= "CreditCardTransactionTypes.CCTransactionType"
                Else
                    sql = "Select CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
                    sql &= "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions On CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
                    sql &= "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And (TransactionTypeId=1 Or TransactionTypeId=5) "
                    sql &= "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
                    sql &= "CreditCardTransactionTypes.CCTransactionType"
                End If
            Else
                ' This query selects only rows with TransactionTypeId 2, 3 or 18, in TransactionId
                ' order.
                sql = "Select TicketId, BankCheckNumber, Amount, GratuityAmount, TransactionTypeId, TransactionId, ExtAuthCode "
                sql &= "FROM Transactions WHERE Archived = 0 And Void = 0 And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18)  ORDER BY TransactionId, TicketId"
            End If

            Using con As New SqlConnection(ConnectionString.ConnString(False))
                con.Open()
                Dim cmd As New SqlCommand(sql, con)

                Dim rd As SqlDataReader = Await cmd.ExecuteReaderAsync()
                ' When no rows come back, the output is the totals text followed by the closing
                ' line break.
                If rd.HasRows Then
                    Do While Await rd.ReadAsync()
                        If ccMethod() <> 0 Then
                            ' POSTAUTH and GRATUITY rows show only the Gratuity column with a
                            ' leading "+". For example, a Gratuity of 3.50 prints as "+$3.50"
                            ' under en-US currency formatting.
                            If rd("CCTransactionTypeAbb") = "POSTAUTH" Or rd("CCTransactionTypeAbb") = "GRATUITY" Then
                                tempO = tempO & vbCr & ExpandLineRpt("  " & Await TranStr(eScreenID.Order, "Order") & "# " & rd("TicketId"), UCase(rd("CardIssuer")) + " " & rd("CCTransactionTypeAbb")) & vbCrLf
                                tempO &= ExpandLineRpt("  CC Trans# " & rd("TransactionId"), "+" & FormatCurrency(rd("Gratuity"))) & vbCrLf
                            Else
                                tempO = tempO & vbCr & ExpandLineRpt("  " & Await TranStr(eScreenID.Order, "Order") & "# " & rd("TicketId"), Trim(UCase(rd("CardIssuer"))) & " " & rd("CCTransactionTypeAbb")) & vbCrLf
                                ' Other card rows show the sum of TxAmount and Gratuity. For
                                ' example, 20.00 and 3.00 print as $23.00.
                                tempO &= ExpandLineRpt("  CC Trans# " & rd("TransactionId"), FormatCurrency(rd("TxAmount") + rd("Gratuity"))) & vbCrLf
                            End If
                        Else
                            ' BankCheckNumber is converted to an Integer and passed to sCardType,
                            ' giving the card label after the transaction type name.
                            tempO = tempO & vbCr & ExpandLineRpt("  " & Await TranStr(eScreenID.Order, "ORDER") & "# " & rd("TicketId"), Await TransactionTypeNameFromTransactionTypeId(CInt(rd("TransactionTypeId"))) & "-" & Await sCardType(CInt(rd("BankCheckNumber")))) & vbCrLf
                            tempO &= ExpandLineRpt("  CC Trans# " & rd("TransactionId"), Await TranStr(eScreenID.Order, "AUTH CODE") & "-" & rd("ExtAuthCode")) & vbCrLf
                            tempO &= ExpandLineRpt("  " & Await TranStr(eScreenID.Order, "SUBTOTAL") & " " & FormatCurrency(rd("Amount")) & " ", Await TranStr(eScreenID.Order, "GRATUITY") & " " & FormatCurrency(rd("GratuityAmount"))) & vbCrLf
                            ' The total adds Amount and GratuityAmount. For example, 40.00 and
                            ' 6.00 print as $46.00.
                            tempO &= ExpandLineRpt("  " & Await TranStr(eScreenID.Order, "TOTAL"), FormatCurrency(rd("Amount") + rd("GratuityAmount"))) & vbCrLf
                        End If
                    Loop
                End If
                ' The reader is closed before the connection is closed, and the Using block
                ' disposes the connection again on exit.
                rd.Close()
                cmd.Dispose()
                con.Close()
                con.Dispose()
            End Using
            ' A closing break separates this report from any text that follows it.
            tempO &= vbCr & vbCrLf

            ' Sql carries only the detail query, not the query used by the totals report.
            Return New MiniReportInfo With {.Sql = sql, .ReportText = tempO}
        Catch ex As System.Exception
            ' Any failure, including in the totals report or a row conversion, is logged under
            ' this method's name, and no partial text is returned.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(CreditCardDetailReport), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Reports\Mini\MiniReportsManagerScreen.vb", 447)
            Return Nothing
        End Try

    End Function

End Class
