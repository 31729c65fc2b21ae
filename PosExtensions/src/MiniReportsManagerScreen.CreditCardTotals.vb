' Builds a plain-text mini-report of card totals grouped by card issuer or, when ccMethod reports
' ccNone, check totals grouped by BankCheckNumber. One SQL string is chosen by processing method
' and run. Each row becomes a padded report line, followed by a total footer. The SQL and text are
' returned together in a MiniReportInfo, or Nothing after any exception is logged.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports LormeTia
Imports System.Linq
Imports Microsoft.VisualBasic

Partial Public Class MiniReportsManagerScreen

#Region "Credit Cards"

    Public Async Function CreditCardTotalsReport() As Task(Of MiniReportInfo)

        Try

            Dim sql As String

            Dim cRpt As String = String.Empty
            Dim lastOpenPreauth As Integer
            Dim totals As Double = 0

            If ccMethod() <> tCCProcessingMethod.ccNone Then

                If CCProcessingMethod() = tCCProcessingMethod.ccNetCard Then

                    ' The NetCard branch counts only TransactionTypeId 5 rows that are neither
                    ' voided nor archived.
                    sql = "Select CreditCardTransactions.CardIssuer,  " &
                          "Count (CardIssuer) As TxCount,  " &
                          "Sum([TxAmount]+[Gratuity]) As TotalAmount " &
                          "FROM CreditCardTransactions "

                    sql += "Where Void = 0 And Archived = 0 And"
                    sql += "(TransactionTypeId=5 ) " &
                           "GROUP BY CreditCardTransactions.CardIssuer "

                ElseIf ccMethod() = tCCProcessingMethod.ccDatacap Then
                    ' The Datacap branch widens the filter to type ids 1, 5 and 14.
                    sql = "Select CreditCardTransactions.CardIssuer, Count (CardIssuer) As TxCount, " &
                          "Sum([TxAmount]+[Gratuity]) As TotalAmount " &
                          "FROM CreditCardTransactions "

                    sql += "Where Void = 0 And Archived = 0 And "
                    sql += "(TransactionTypeId =1 Or TransactionTypeId=5 Or TransactionTypeId= 14) " &
                           "GROUP BY CreditCardTransactions.CardIssuer "

                Else

                    ' Any other card processor uses type ids 1, 4 and 5.
                    sql = "Select CreditCardTransactions.CardIssuer, " &
                          "Count (CardIssuer) As TxCount, " &
                          "Sum([TxAmount]+[Gratuity]) As TotalAmount " &
                          "FROM CreditCardTransactions "

                    sql += "Where Void = 0 And Archived = 0 And "
                    sql += "(TransactionTypeId =1 Or TransactionTypeId=4 Or TransactionTypeId=5) " &
                           "GROUP BY CreditCardTransactions.CardIssuer "


                End If
            Else
                'these are checks
                sql = "Select BankCheckNumber, " &
                      "Sum([Amount]+[GratuityAmount]) As TotalAmount " &
                      "FROM Transactions "

                ' Checks come from the Transactions table with type ids 2, 3 and 18, and this
                ' query returns no TxCount column.
                sql += "Where Void = 0 And " &
                       "(TransactionTypeId  = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) And Archived = 0 And Void = 0 " &
                       "Group By BankCheckNumber"

            End If

            'set up connection and command objects
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)

                'let's execute the above sql and return a datareader that contains the results to thr above sql string
                Dim dr As SqlDataReader
                dr = Await cmd.ExecuteReaderAsync

                'now that we have the datareader, check to see if it contains something
                If dr.HasRows = True Then

                    'now our datareader is loaded with results, let's use it
                    'the below while..end while loop will iterate through datareader

                    While Await dr.ReadAsync

                        ' This test must pick the same branch as the SQL choice above, because the
                        ' card query has CardIssuer and TxCount while the check query has
                        ' BankCheckNumber instead.
                        If ccMethod() <> tCCProcessingMethod.ccNone Then

                            If lastOpenPreauth = 1 AndAlso (CCProcessingMethod() = tCCProcessingMethod.ccNetCard) Then
                                cRpt &= vbCr & _
                                                centerLineRpt(Await _translations.TranStr(Enums.eScreenID.PosForm,
                                                 "OPEN PREAUTHS Not INCLUDED"), 40) & vbCrLf

                            End If

                            ' For example, issuer VISA with 3 rows summing 42.5 gives the label "
                            ' VISA (3)" and FormatCurrency(42.5) as the right-hand text.
                            cRpt &= vbCr & expandLineRpt("  " & dr("CardIssuer") + " (" & dr("TxCount").ToString + ")", FormatCurrency(dr("TotalAmount")))

                        Else

                            cRpt &= vbCr & expandLineRpt("  " & Await _miniReportHelpers.sCardType(dr("BankCheckNumber")), FormatCurrency(dr("TotalAmount")))

                        End If

                        ' The grand total sums every row's TotalAmount, which already includes
                        ' gratuity.
                        totals += dr("TotalAmount")

                    End While

                End If

                ' The footer is added only for a positive grand total, so an empty result gives
                ' empty ReportText with no TOTAL line.
                If totals > 0 Then
                    cRpt &= vbCr & ExpandLineRpt(String.Empty, "________") & vbCrLf
                    cRpt &= ExpandLineRpt(String.Empty, "¯¯¯¯¯¯¯¯") & vbCrLf
                    cRpt &= ExpandLineRpt(" ", "TOTAL: " & FormatCurrency(totals)) & vbCrLf

                End If
                'clean up
                dr.Close()
                ' These explicit closes run before the Using block also disposes the connection.
                cmd.Dispose()
                conn.Close()
                conn.Dispose()
            End Using

            ' The SQL is returned alongside the text, so the caller gets the exact query that
            ' produced the report.
            Dim mrInfo As New MiniReportInfo

            mrInfo.Sql = sql
            mrInfo.ReportText = cRpt

            Return mrInfo

        Catch ex As Exception

            ' Any failure, whether connecting, querying or converting a value, is logged, and the
            ' caller receives Nothing instead of a MiniReportInfo.
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            Return Nothing

        End Try

    End Function

#End Region

End Class
