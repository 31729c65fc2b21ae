Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle

    Partial Public Class SettleScreenViewModel
        Inherits BaseViewModel

        ''' <summary> Customer Account
        '''   Input - Using the current/displayed order 
        '''         - user enters tip &/ amount
        '''   Process- save transaction, deposit payment due
        '''   Process - load current customer account - does print of all transactions since last balance sheet
        '''   Recall - bring up the last receipt used
        '''   Summary - shows all transactions not on current order
        ''' </summary> 

#Region "Transaction Processes"

        ''' <summary>
        ''' Customer Account
        ''' PERFORMS THE TRANSACTION PROCESS
        ''' </summary>
        Private Async Function CustomerAccountTransactionProcess() As Task

            Try

                Dim orderAmountDueDouble As Double = 0.0 'to post to order
                Dim tenderedDouble As Double = 0.0 'to post to order
                Dim gratuityDouble As Double = 0.0 'save change amount tendered so as not to disrupt amount tended when leaving screen
                Dim saleAmount As Double = 0.0

                gratuityDouble = If(IsNumeric(CustomerAccountTransactionGratuityText), CDbl(CustomerAccountTransactionGratuityText), 0)

                ' The tip falls back to 0 when it is not numeric, but the amount has no fallback:
                ' non-numeric amount text throws here, and the Catch stops the process before
                ' anything is posted.
                saleAmount = CDbl(CustomerAccountTransactionAmountText) + gratuityDouble

                tenderedDouble = (saleAmount)

                AmountTenderedCompleteText = $"{TT_PAYMENTAMOUNT} {FormatCurrency(tenderedDouble,)}"
                _AmountTenderedText = FormatCurrency(tenderedDouble,)
                AmountTenderedCompleteText = $"{TT_AMOUNTTENDERED} {AmountTenderedText}"

                ChangeDueCompleteText = TT_NOCHANGEDUE
                ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString()

                ' The order is credited at most its balance due, while the account is charged the
                ' full sale amount. For example, balance 40.00, amount 45.00 and tip 5.00 gives
                ' 50.00 charged and tendered, but 40.00 applied to the order.
                If saleAmount > CurrentOrder.BalanceDue Then
                    orderAmountDueDouble = CurrentOrder.BalanceDue
                Else
                    orderAmountDueDouble = saleAmount    'THIS SHOULD BE CUSTOMER GUIDE NUMBER?
                End If
                ''''''''''''''''''''''''
                'POST TRANSACTION TO SERVER - WAITING
                ''''''''''''''''''''''''
                Dim customerAccountTransactionNew As New CustomerAccountTransaction
                customerAccountTransactionNew.CustomerAccountId = SelectedCustomerAccount.CustomerAccountId
                customerAccountTransactionNew.CustomerId = SelectedCustomerAccount.CustomerId
                customerAccountTransactionNew.UserId = CurrentOrder.CashierUserId
                customerAccountTransactionNew.CashierId = CurrentOrder.CashierUserId.GetValueOrDefault
                customerAccountTransactionNew.SaleAmount = saleAmount
                customerAccountTransactionNew.DepositAmount = 0  'FOR CHANGE IF MORE DEALS WITH ACCOUNT IS PAID 'needed???
                customerAccountTransactionNew.OrderId = CurrentOrder.OrderId.GetValueOrDefault

                ' The account charge is saved before the order transaction, and nothing here
                ' undoes it if a later step fails. The calls answer False or a TransactionId of 0
                ' on a failure: a charge not saved posts nothing to the order, and either failure
                ' stops the process and is told to the user (see the Catch).
                If Not Await HttpClient.SaveCustomerAccountTransaction(customerAccountTransactionNew) Then Throw New Exception("The account was not charged.")

                Dim saveStatus As TransactionStatus = Await HttpClient.SaveTransaction(SelectedTransactionType.TransactionTypeId, orderAmountDueDouble, tenderedDouble, 0, gratuityDouble, CurrentOrder, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0, 0)
                If saveStatus.TransactionId = 0 Then Throw New Exception($"The account was charged {FormatCurrency(saleAmount,)}, but the payment was not saved to order #{CurrentOrder.OrderId}.")

                ' The customer receipt is triggered only when this payment settles the order.
                If saveStatus.IsSettled Then
                    MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)
                End If

                Await ReceiptCashDrawerThirdParty()

                If Await GetBooleanSetting("CustomerAccountSummaryAutoPrint") Then
                    Await PrintCustomerAccount(SelectedCustomerAccount.CustomerAccountId)
                End If

                ' The order is reloaded after saving so the screen shows its balance with this
                ' payment applied.
                Await LoadOrder(CurrentOrder.OrderId.GetValueOrDefault, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)

                Await ReloadCustomerAccount()

                WeakReferenceMessenger.Default.Send(New GetOrdersMessage())

                FinishUpVisible = True

                PoleDisplayOutput("ACCOUNT " & SelectedCustomerAccount.CustomerAccountId.ToString, FormatCurrency(saleAmount,), False)

            Catch ex As Exception
                ' The error is logged and told to the user; the two failures above say whether
                ' the account was charged.
                ErrorLog.WriteErrorLog(ex)
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                    .Message = ex.Message,
                    .MessageType = NotificationMessageType.Error,
                    .Title = "Customer Account Error"})
            End Try
        End Function


        Private Async Function ReloadCustomerAccount() As Task
            Try
                For Each thisCustomerAccount As CustomerAccount In CustomerAccountsListFiltered
                    If thisCustomerAccount.CustomerAccountId = SelectedCustomerAccount.CustomerAccountId Then   'CustomerAccountSummaryText
                        Dim thisCustomerAccountRemaining As CustomerAccount = thisCustomerAccount
                        ' The balance comes from the server instead of being adjusted locally, so
                        ' it includes every posted charge.
                        thisCustomerAccountRemaining.BalanceDue = Await HttpClient.CustomerAccountBalance(thisCustomerAccount.CustomerAccountId)
                        thisCustomerAccountRemaining = Nothing
                        ' Remaining credit never goes below zero. A limit of 500 with balance 120
                        ' leaves 380, and with balance 520 it leaves 0.
                        thisCustomerAccount.RemainingAmount = If(thisCustomerAccount.MaximumValue - thisCustomerAccount.BalanceDue > 0, thisCustomerAccount.MaximumValue - thisCustomerAccount.BalanceDue, 0)
                        thisCustomerAccount.RemainingAmountSettleScreenText = $"{FormatCurrency(thisCustomerAccount.RemainingAmount,)} {TT_AVAILABLE}" 'UPDATES CustomerAccount Summary detail on screen
                        thisCustomerAccount.LastUsed = $"{FormatDateTime(Now, DateFormat.ShortDate)} {Format(Now, "h:mm tt")}"
                        thisCustomerAccount = Nothing
                        ' Only the first account with a matching id is updated.
                        Exit For
                    End If
                Next

                CustomerAccountShowInfo()

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region 'Transaction Processes 

#Region "Customer Account Filter"

        '''' <summary>
        ''''  Running of the customer accounts filter
        ''''  </summary>
        Public Async Function FilterCustomerAccounts() As Task
            Try
                ' The scanner terminator is stripped from the bound text itself, so it also leaves
                ' the search box.
                CustomerAccountsFilterText = Replace(CustomerAccountsFilterText, wedgeScannerTerminator, "")

                Dim lowerFilterText As String = CustomerAccountsFilterText.ToLower

                ' Fewer than two characters, including empty text, clears the results without a
                ' server call.
                If Len(lowerFilterText) < 2 Then
                    CustomerAccountsListFiltered = New List(Of CustomerAccount)
                    Exit Function
                End If

                Dim filterResults As IEnumerable(Of CustomerAccount) = Await HttpClient.CustomerAccountsListByName(lowerFilterText)
                CustomerAccountsListFiltered = New List(Of CustomerAccount)(filterResults)

                WeakReferenceMessenger.Default.Send(Of CustomerAccountsScrollToTop)(New CustomerAccountsScrollToTop)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Public Async Function LoadCustomerAccounts() As Task

            Try
                Await Dataservice.GetCustomerAccounts()

                CustomerAccountsListAll = Dataservice.CustomerAccounts
                CustomerAccountsFilterText = String.Empty
                ' Both properties now refer to the same list instance.
                CustomerAccountsListFiltered = CustomerAccountsListAll

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region 'Customer Account Filter

    End Class

End Namespace
