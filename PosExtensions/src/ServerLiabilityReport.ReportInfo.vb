' Builds the complete server liability report and the on-screen state that goes with it. It
' selects each user with non-void, unarchived tickets, or only the given user, and for each one
' calls the section builders in turn. The shown builders each append text and leave their total in
' a shared field. After the sections have run, the method combines those fields into the amount
' the server owes or receives. When reporting all users it appends a count of unsettled tickets.
' The result carries the text, the open-order list, and the totals and button state from the last
' user processed.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport

    Public Async Function ServerLiabilityReportInfo(userId As Integer) As Task(Of LiabilityReportInfo)

        Dim dbConnection As SqlClient.SqlConnection = Nothing
        Try
            Dim strSQL As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty
            Dim reportInfo As New LiabilityReportInfo

            'Header
            strLiabilityTextLog = MiniReportFormat.MiniReportHeader(reportHeaderText, Await _translations.TranStr(eScreenID.MultipleScreens, "SERVER LIABILITIES"), "")

            'Check to see if there are any Orders to display
            strSQL = "Select Distinct UserId From Tickets Where Void=0 And Archived = 0"
            ' A userId of 0 means every user with a non-void, unarchived ticket appears; any other
            ' value limits the report to that user.
            If userId <> 0 Then
                strSQL = strSQL & " And (Tickets.UserId = @UserId)"
            End If

            Dim hasTickets As Boolean = False
            dbConnection = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            dbConnection.Open()
            Dim dbCommand = New SqlClient.SqlCommand(strSQL, dbConnection)
            ' The parameter is added even when the SQL does not reference it, which SqlCommand
            ' accepts.
            dbCommand.Parameters.AddWithValue("@UserId", userId)
            Dim myReader As SqlClient.SqlDataReader

            myReader = Await dbCommand.ExecuteReaderAsync
            ' Captured before reading so the open-orders count at the end can tell whether any
            ' user was reported.
            hasTickets = myReader.HasRows

            Do While Await myReader.ReadAsync

                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine
                strLiabilityTextLog &= MiniReportFormat.CenterLineRpt(UCase(Await MiscUtilities.UserFullNameFirstLast(myReader.Item("UserId"))), 40) & VBNewLine
                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine

                ' The section calls come before the calculation below, which reads the totals the
                ' shown builders store in shared fields (ordersTotal, transactionsTotal,
                ' nonCashGratuitiesTotal, creditCardFees, cashAlreadyPaidOut). The shown builders
                ' open their own connections rather than using this reader's.
                strLiabilityTextLog &= Await strTicketDetails(myReader.Item("UserId"))

                strLiabilityTextLog &= Await strTransactionDetails(myReader.Item("UserId"))

                strLiabilityTextLog &= Await strGratuityDetails(myReader.Item("UserId"))

                strLiabilityTextLog &= Await strTotalServerDeposits(myReader.Item("UserId"))

                strLiabilityTextLog &= Await strServerMandatoryGratuities(myReader.Item("UserId"))

                strLiabilityTextLog &= Await strServerCashAlreadyPaidOut(myReader.Item("UserId"))

                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine

                Dim ordersTotalAfterOtherPayments As Double

                ' The result is orders minus payments and deposits, plus cash already paid out;
                ' for example 100.00 − 60.00 − 10.00 + 5.00 = 35.00.
                ordersTotalAfterOtherPayments = ordersTotal - transactionsTotal - depositsTotal + cashAlreadyPaidOut

                ' Settings are read again for every user. Turning this one on subtracts non-cash
                ' tips, so 8.00 in tips brings the example down to 27.00.
                Dim deductGratuities = Await MiscUtilities.GetBool("ServerBankingDeductGratuities", False)
                If deductGratuities Then
                    ordersTotalAfterOtherPayments -= nonCashGratuitiesTotal
                End If

                Dim deductMandatoryGratuities = Await MiscUtilities.GetBool("ServerBankingDeductMandatoryGratuities", False)
                If deductMandatoryGratuities Then
                    ordersTotalAfterOtherPayments -= mandatoryGratuitiesTotal
                End If

                ' Credit card tip fees are added back: a 3% setting on 8.00 of tips gives 0.24,
                ' which brings the example to 27.24.
                ordersTotalAfterOtherPayments += creditCardFees

                ' Rounding to two decimals here means a remainder below half a cent counts as zero
                ' in the sign test below.
                ordersTotalAfterOtherPayments = FormatNumber(ordersTotalAfterOtherPayments, 2)

                ' Overwritten on each pass, so with several users the returned Liability belongs
                ' to the last user processed.
                reportInfo.Liability = ordersTotalAfterOtherPayments

                'Summary

                strLiabilityTextLog &= MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "SUMMARY"), 40) & VBNewLine
                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine

                ' Each summary line carries the sign it has in the calculation: "+" adds to what
                ' the server owes and "-" reduces it.
                strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "ORDERS") & ":  ", FormatNumber(ordersTotal, 2) & "+") & VBNewLine
                strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "TRANSACTIONS") & ":  ", FormatNumber(transactionsTotal, 2) & "-") & VBNewLine
                ' Deposits, paid-outs and the optional deductions are printed only when positive;
                ' orders and transactions print even at zero.
                If depositsTotal > 0 Then
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "DEPOSITS") & ":  ", FormatNumber(depositsTotal, 2) & "-") & VBNewLine
                End If
                If cashAlreadyPaidOut > 0 Then
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "ALREADY PAID OUT") & ":  ", FormatNumber(cashAlreadyPaidOut, 2) & "+") & VBNewLine
                End If

                ' Reads the same setting as the deduction above, so a gratuity line is shown
                ' exactly when the gratuities were subtracted.
                Dim displayNonCashGratuitiesAsPaid = Await MiscUtilities.GetBool("ServerBankingDeductGratuities", False)
                If displayNonCashGratuitiesAsPaid AndAlso nonCashGratuitiesTotal > 0 Then
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "NON CASH GRATUITIES") & ":  ", FormatNumber(nonCashGratuitiesTotal, 2) & "-") & VBNewLine
                End If

                Dim displayMandatoryGratuitiesAsPaid = Await MiscUtilities.GetBool("ServerBankingDeductMandatoryGratuities", False)
                If displayMandatoryGratuitiesAsPaid AndAlso mandatoryGratuitiesTotal > 0 Then
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "MANDATORY GRATUITIES") & ":  ", FormatNumber(mandatoryGratuitiesTotal, 2) & "-") & VBNewLine
                End If

                If creditCardFees > 0 Then
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "CREDIT CARD FEES") & ":  ", FormatNumber(creditCardFees, 2) & "+") & VBNewLine
                End If

                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine

                ' A positive balance means the server owes money and may deposit it, a negative
                ' one means the server is owed, and zero means nothing is due.
                If ordersTotalAfterOtherPayments > 0 Then
                    'Must Pay
                    reportInfo.EndShiftButtonEnabled = True
                    reportInfo.DepositButtonEnabled = True
                    reportInfo.BackgroundColor = "Crimson"
                    reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "OWES") & ":  " & FormatCurrency(ordersTotalAfterOtherPayments, -1)


                    Dim secondAttendant = Await MiscUtilities.UserFirstLastInitial(myReader.Item("UserId"))

                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & UCase(secondAttendant) & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "MUST PAY") & ":  ", FormatCurrency(ordersTotalAfterOtherPayments, -1)) & VBNewLine

                ElseIf ordersTotalAfterOtherPayments < 0 Then
                    ' Receives
                    reportInfo.EndShiftButtonEnabled = True 'so we can create a transaction to 'zero out' the banking table
                    reportInfo.DepositButtonEnabled = False
                    reportInfo.BackgroundColor = "DarkGoldenrod"
                    ' Shown with an explicit plus and the absolute value; for example, a result of
                    ' −12.50 displays as RECEIVES followed by + and 12.50 in the local currency
                    ' format.
                    reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "RECEIVES") & ":  +" & FormatCurrency(Math.Abs(ordersTotalAfterOtherPayments), -1)

                    Dim secondAttendant = Await MiscUtilities.UserFirstLastInitial(myReader.Item("UserId"))
                    strLiabilityTextLog &= MiniReportFormat.ExpandLineRpt("   " & UCase(secondAttendant) & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "RECEIVES"), FormatCurrency(Math.Abs(ordersTotalAfterOtherPayments), -1)) & VBNewLine
                Else
                    ' With nothing due, end of shift is enabled only if the user still has
                    ' unsettled tickets; that method also returns True when its check fails.
                    reportInfo.EndShiftButtonEnabled = Await UserHasOpenOrders(myReader.Item("UserId"))
                    reportInfo.DepositButtonEnabled = False 'removed for last business day menu auto close
                    reportInfo.BackgroundColor = "DarkGreen"
                    reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "NO BALANCE DUE")

                    Dim secondAttendant = Await MiscUtilities.UserFirstLastInitial(myReader.Item("UserId"))
                    strLiabilityTextLog &= MiniReportFormat.CenterLineRpt(UCase(secondAttendant) & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "PAID IN FULL"), 40) & VBNewLine
                End If

                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & VBNewLine & VBNewLine & VBNewLine
            Loop

            dbCommand.Dispose()
            myReader.Close()
            dbConnection.Close()
            dbConnection.Dispose()

            ' Runs only for the all-users report, and only when at least one user was listed.
            If hasTickets AndAlso userId = 0 Then 'more than one user has orders

                ' A single row holds the count of all unsettled tickets.
                strSQL = "Select Count(TicketId) As CountOfTicketId From Tickets Where Tickets.Settled = 0 And Tickets.Void = 0 And Tickets.Archived = 0"

                dbConnection = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                dbConnection.Open()
                dbCommand = New SqlClient.SqlCommand(strSQL, dbConnection)

                myReader = Await dbCommand.ExecuteReaderAsync

                Do While Await myReader.ReadAsync
                    ' A zero count adds nothing, so the open-orders notice appears only when
                    ' unsettled tickets exist.
                    If myReader("CountOfTicketId") > 0 Then
                        strLiabilityTextLog &= VBCr & MiniReportFormat.CenterLineRpt(myReader("CountOfTicketId").ToString & " " & UCase(Await _translations.TranStr(eScreenID.MultipleScreens, "OPEN ORDERS")), 40)
                        strLiabilityTextLog &= MiniReportFormat.CenterLineRpt(UCase(Await _translations.TranStr(eScreenID.MultipleScreens, "See Open Orders Log For Details")), 40) & VBNewLine
                    End If
                Loop

                dbCommand.Dispose()
                myReader.Close()
                dbConnection.Close()
                dbConnection.Dispose()
            End If

            strLiabilityTextLog = strLiabilityTextLog & VBCr & VBNewLine & VBNewLine

            ' The list is copied into a new collection. It holds the open orders added for every
            ' user processed in this run, since nothing in this method clears it.
            reportInfo.OpenOrders = New System.Collections.ObjectModel.ObservableCollection(Of LiabilityReportOpenOrderInfo)(openOrders)
            reportInfo.Report = strLiabilityTextLog
            reportInfo.NonCashGratuities = nonCashGratuitiesTotal
            reportInfo.MandatoryGratuities = mandatoryGratuitiesTotal
            reportInfo.DeliveryCharges = 0
            reportInfo.AlreadyPaid = cashAlreadyPaidOut
            reportInfo.CreditCardFees = creditCardFees

            Return reportInfo

        Catch ex As Exception
            ' On any failure the caller receives Nothing rather than a partial report, and only
            ' the connection is disposed here.
            ErrorLog.WriteErrorLog(ex, "ServerLiabilityReportInfo")
            If dbConnection IsNot Nothing Then dbConnection.Dispose()
            Return Nothing
        End Try

    End Function

End Class
