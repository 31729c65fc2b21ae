' Loads the current order's transactions from the server into a bindable list and drives the
' inline void confirmation and the actions offered once settlement finishes. Clicking void reloads
' the list with that transaction's confirmation shown, cancel reloads it with none shown, and
' confirm passes the id to VoidTransaction. TransactionCompleteClicked maps numeric button ids
' from the transaction detail control to printing, order, login and panel-visibility actions. Each
' handler logs exceptions through WriteErrorLog instead of letting them propagate.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports HttpClientAPI
Imports PosExtensions
Imports SettingsHelpers
Namespace ViewModels.Settle

Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

    'Transactions
    Private Async Function LoadTransactions(Optional voidConfirmationId As Integer = 0) As Task
        Try
            ' A missing OrderId is sent as 0.
            Dim transactions = Await HttpClient.OrderTransactions(CurrentOrder.OrderId.GetValueOrDefault())
            ' The list is replaced rather than cleared, so the property change is raised by hand
            ' at the end instead of relying on collection events.
            _TransactionsList = New ObservableCollection(Of Transaction)
            If transactions IsNot Nothing Then
                For Each transaction In transactions
                    ' CanVoid needs both the server's flag and the current user's void permission,
                    ' and a null permission counts as denied.
                    Dim t = New Transaction With {
                            .Amount = transaction.Amount,
                            .CashierName = transaction.CashierName,
                            .DateTimeStamp = transaction.DateTimeStamp,
                            .IsPreAuth = transaction.IsPreAuth,
                            .OrderId = transaction.OrderId,
                            .TransactionId = transaction.TransactionId,
                            .TransactionTypeId = transaction.TransactionTypeId,
                            .Description = transaction.Description,
                            .UserId = transaction.UserId,
                            .ExtendedInfo = transaction.ExtendedInfo,
                            .CanVoid = transaction.CanVoid AndAlso CurrentUser.CurrentPermission.AllowTransactionVoid.GetValueOrDefault(),
                            .StationDrawerText = TT_POSSTATIONID & " " & transaction.TerminalId
                        }

                    ' Only the row whose id matches shows the confirmation. For example, 42 shows
                    ' it on transaction 42 alone, while the default 0 hides it on every row.
                    If voidConfirmationId = 0 Then
                        t.TransactionVoidConfirmVisible = False
                    ElseIf voidConfirmationId = t.TransactionId Then
                        t.TransactionVoidConfirmVisible = True
                    Else
                        t.TransactionVoidConfirmVisible = False
                    End If

                    ' Pre-auth rows always get the PreAuth icon whatever their type. For other
                    ' rows, a null type id is looked up as 0.
                    If t.IsPreAuth = False Then
                        t.XamlPathIcon = PosExtensions.Utilities.XamlPathConstants.XamlPathPaymentMethodButtonIcon(t.TransactionTypeId.GetValueOrDefault())
                    Else
                        t.XamlPathIcon = PosExtensions.Utilities.XamlPathConstants.XamlPathPaymentMethodButtonIcon(CInt(eTransactionType.PreAuth))
                    End If


                    _TransactionsList.Add(t)
                Next
            End If
            ' With no transactions, the transactions button is disabled and the screen falls back
            ' to showing only the payment methods.
            TransactionButtonEnabled = TransactionsList.Count > 0
            If TransactionsList.Count < 1 Then
                HideAllExceptPaymentMethods()
            End If
            OnPropertyChanged(NameOf(TransactionsList))
        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

    'Void Transaction
    Public Async Function TransactionVoidCancelClicked(transactionId As Integer) As Task
        Try
            ' Reloading with no id hides every void confirmation. The transactionId argument is
            ' not used here.
            Await LoadTransactions()
        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function TransactionVoidClicked(transactionId As Integer) As Task
        Try
            ' Reloading the list with this id is what reveals its confirmation.
            Await LoadTransactions(transactionId)
        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function TransactionVoidConfirmClicked(transactionId As Integer) As Task
        Try
            Await VoidTransaction(transactionId)
        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function VoidGiftCardCloudTransaction(transaction As Transaction,
                                                        giftCardTransaction As GiftCardTransaction) As Task
        Try

        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

    'Recieved button click from Transaction Detail control
    Private Async Function TransactionCompleteClicked(buttonId As Integer) As Task
        Try
            Dim currentOrderId = CurrentOrder.OrderId.GetValueOrDefault()
            ' Ids 3 and 8 do the same thing, and any unlisted id does nothing.
            Select Case buttonId
                Case 1 'New Order
                    ' These Value reads throw if the order lacks any of them. The Catch then logs
                    ' the error, and StartOver and LoadOrder are skipped.
                    Dim cashierUserId = CurrentOrder.CashierUserId.Value
                    Dim cashDrawerId = CurrentOrder.CashDrawerId.Value
                    Dim quickServe = CurrentOrder.QuickServe.Value
                    StartOver()
                    Await LoadOrder(currentOrderId, cashierUserId, cashDrawerId, quickServe, 0, False, StayOnOrderEntryScreen())
                Case 2 'Print Customer Receipt
                    Await PrintCustomerReceipt(currentOrderId, False, False, False, False, False, "", False)
                Case 3
                    Finished()
                Case 4
                    PoleDisplayOutput("", "", True)
                    Await mainWindowRef.LoginShowHide(True)
                Case 5 'Print Gift Card Receipt
                    ' Without a selected customer account, a gift card receipt is printed.
                    ' Sell/reload transactions print nothing, and cloud gift cards take their own
                    ' path.
                    If SelectedCustomerAccount.CustomerAccountId = 0 Then
                        If SelectedTransactionType.TransactionTypeId = eTransactionType.SellReloadGiftCard Then Exit Select
                        If _giftCards.GiftCardMethod = eGiftCardMethod.Cloud Then
                            Await PrintGiftCardCloud()
                            Exit Select
                        End If
                        ' Non-cloud cards use the trimmed number typed into the ID entry.
                        Dim giftCardNumber = Trim(IDEnteredText)
                        Await PrintGiftCard(giftCardNumber)
                    Else
                        Await PrintCustomerAccount(SelectedCustomerAccount.CustomerAccountId)
                    End If
                Case 6 'Start New Order
                    PoleDisplayOutput("", "", True)
                    ' The current order id is passed to StartOrder before the view switches from
                    ' settle to order entry.
                    Await orderEntryRef.StartOrder(0, currentOrderId, 0, 0, 0, 0, False, False, 0, CStr(0))
                    mainWindowRef.OrderEntryVisible = True
                    mainWindowRef.SettleVisible = False
                Case 7
                    ' Repeated presses toggle between showing the transactions panel and showing
                    ' only the payment methods.
                    If Not TransactionsVisible Then
                        TransactionsVisible = True
                    Else
                        HideAllExceptPaymentMethods()
                    End If
                Case 8
                    Finished()
                Case 9
                    HideAllExceptPaymentMethods()
            End Select
        Catch ex As System.Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class

End Namespace
