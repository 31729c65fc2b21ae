Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Base.ZalrinorPosModels
Imports NormeVia.ViewModels.Orders
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.CreditCards
    Partial Public Class CreditCardsViewModel
        Inherits BaseViewModel

#Region "Methods"

        ''' <summary>
        ''' Async Sub cannot be awaited by its caller, so every exception has to be caught and
        ''' logged here.
        ''' </summary>
        Private Async Sub GetCurrentTransactionsList()
            Try

                ' The filter is reset before reloading so the new list is not shown under an old
                ' filter.
                TransactionsListFilterIndex = 0

                'only allow users with permissions to see credit cards from other users to do so
                Dim lngUserId As Integer
                ' An id of 0 is sent instead of the user's own id when the permission allows cards
                ' from other users.
                If CurrentUser.CurrentPermission.AllowCreditCardOtherUsers Then
                    lngUserId = 0
                Else
                    lngUserId = CurrentUser.UserId
                End If

                ' The result is copied into a new List so the field holds its own instance.
                currentTransactionsList = New List(Of CreditCardTransaction)(Await HttpClient.CreditCardCurrentTransactionsList(VatTax, lngUserId))


                'make adjustments to the buttons and pagebuttons
                SetTransactionsListButtonVisibility()
                ' Tell the view to scroll back to the top of the freshly loaded list.
                WeakReferenceMessenger.Default.Send(New CreditCardTransactionsListScrollToTopMessage())

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(GetCurrentTransactionsList))
            End Try
        End Sub

        Private Async Function RefundCreditCardTransaction() As Task
            Await ProcessRefundDCDirect()
        End Function

        ''' <summary>
        ''' Setting the pad text first matters: the refund and signature-slip branches re-run the
        ''' enter key, which reads the transaction id from that text.
        ''' </summary>
        Private Async Function TransactionSelected(ByVal transactionId As Integer) As Task
            Try

                'set the Id entry number to the selected transaction
                IDEntryNumberPadText = transactionId.ToString

                ActiveCreditCardTransaction = New CreditCardTransaction

                'Get the transaction
                ActiveCreditCardTransaction = Await HttpClient.GetCreditCardTransaction(transactionId)

                'Get the order
                CurrentOrder = Await HttpClient.LoadOrderToSettle(ActiveCreditCardTransaction.OrderId, VatTax)

                ' The cashier on the loaded order is replaced with the user working this screen.
                CurrentOrder.CashierUserId = CurrentUser.UserId

                ' A BarTabId of Nothing compares as not greater than 0, so orders without a tab
                ' take the Else branch and get an empty description.
                If ActiveCreditCardTransaction.BarTabId > 0 Then

                    'make sure to set the bar tab total correctly so the order can be processed normaly including the datecash and handling WEB orders from zalrinor high seas

                    Dim dblBarTabOrderTotal As Double = Await HttpClient.GetOrderTotalByBarTabId(ActiveCreditCardTransaction.BarTabId.GetValueOrDefault, VatTax)

                    'build the total description for the button
                    ActiveCreditCardTransaction.BarTabOrderTotalDescription = "BAR TAB TOTAL"
                    ActiveCreditCardTransaction.BarTabOrderTotal = dblBarTabOrderTotal
                Else
                    ActiveCreditCardTransaction.BarTabOrderTotalDescription = String.Empty
                End If

                TransactionsListVisible = False

                ' The void sale message is shown only for TransactionTypeId 1.
                If ManagerFunction = eManagerFunction.Void Then
                    VoidSaleMessageVisible = If(ActiveCreditCardTransaction.TransactionTypeId = 1, True, False)
                    IDEntryConfirmationVisible = True

                ElseIf ManagerFunction = eManagerFunction.Reversal Then
                    VoidSaleMessageVisible = If(ActiveCreditCardTransaction.TransactionTypeId = 1, True, False)
                    IDEntryConfirmationVisible = True

                ElseIf ManagerFunction = eManagerFunction.Refund Then
                    'transaction has been identified as refund and selected so handle it directly
                    Await IdEntryNumberPadButtonClicked(100)

                ElseIf ManagerFunction = 0 Then
                    ChargeAmountNumberPadText = String.Empty
                    ChargeAmountHeaderText = TT_ENTERTHEGRATUITYAMOUNT
                    IDEntryConfirmationVisible = True

                ElseIf ManagerFunction = eManagerFunction.SignatureSlip Then
                    'transaction has been identified as signature slip and selected so handle it directly
                    Await IdEntryNumberPadButtonClicked(100)

                End If

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(TransactionSelected))
            End Try
        End Function

        ''' <summary>
        ''' Button ids 0 to 9 are digits, 88 closes, 99 deletes the last digit and 100 enters; any
        ''' other id only clears the error state.
        ''' </summary>
        Private Async Function IdEntryNumberPadButtonClicked(ByVal buttonId As Integer) As Task
            Try

                'Note: Unlike other Welsanex number pads on this number pad the button id equals the number
                'So any digit from 0 to 9 represent a numeric button
                'Note: The Code button is not identified with a number

                'hide any error and clear the error text
                IDEntryNumberPadErrorVisible = False
                ' "NOT FOUND" is written into the pad itself on a failed lookup, so it is cleared
                ' before the key is applied; this text must match the one set below.
                If IDEntryNumberPadText = "NOT FOUND" Then
                    IDEntryNumberPadText = String.Empty
                End If

                Select Case buttonId
                    ' Seven digits at most, so the largest entry, 9,999,999, stays well inside the
                    ' Integer range used by CInt on enter.
                    Case 0 To 9
                        'Numeric button pressed
                        If Len(IDEntryNumberPadText) < 7 Then IDEntryNumberPadText &= buttonId.ToString

                    Case 88
                        'close button clicked
                        SelectedManagerButtonId = 0
                        IDEntryNumberPadVisible = False
                        TransactionsListVisible = False

                    Case 99
                        'back button pressed
                        If Len(IDEntryNumberPadText) > 0 Then
                            ' Drops the last digit, e.g. "1234" becomes "123".
                            IDEntryNumberPadText = Left(IDEntryNumberPadText, Len(IDEntryNumberPadText) - 1)
                        End If

                    Case 100
                        'enter button pressed
                        If Len(IDEntryNumberPadText) > 0 Then
                            'attempt to read the credit card transaction

                            ActiveCreditCardTransaction = New CreditCardTransaction

                            'Get the transaction
                            ActiveCreditCardTransaction = Await HttpClient.GetCreditCardTransaction(CInt(IDEntryNumberPadText))

                            'Make sure an transaction was selected
                            If ActiveCreditCardTransaction.TransactionId > 0 Then
                                'get the open order for the selected tab
                                CurrentOrder = Await HttpClient.LoadOrderToSettle(ActiveCreditCardTransaction.OrderId, VatTax)

                                TransactionsListVisible = False

                                If ManagerFunction = 0 Then
                                    ChargeAmountNumberPadText = String.Empty
                                    ChargeAmountHeaderText = TT_ENTERTHEGRATUITYAMOUNT
                                    ChargeAmountNumberPadVisible = True

                                ElseIf ManagerFunction = eManagerFunction.Refund Then
                                    ChargeAmountNumberPadText = String.Empty
                                    ChargeAmountHeaderText = "ENTER THE REFUND AMOUNT"
                                    ChargeAmountNumberPadVisible = True

                                Else
                                    IDEntryConfirmationVisible = True
                                End If

                                IDEntryConfirmationVisible = True
                            Else
                                ' Left in the pad as the error text; the next key press clears it.
                                IDEntryNumberPadText = "NOT FOUND"
                                IDEntryNumberPadErrorVisible = True
                                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.BackgroundColor = "red", .TextColor = "white", .Text = "Transaction not found"})
                            End If

                        Else
                            'no transactionId entered
                            IDEntryNumberPadErrorVisible = True
                            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.BackgroundColor = "red", .TextColor = "white", .Text = "Transaction not found"})
                        End If
                End Select
            Catch ex As Exception
                WriteErrorLog(ex, NameOf(IdEntryNumberPadButtonClicked))
            End Try
        End Function

        Private Async Function VoiceAuthTransaction() As Task
            Try

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(VoiceAuthTransaction))
            End Try
        End Function

        Private Async Function VoidCreditCardTransaction() As Task
            Try

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(VoidCreditCardTransaction))
            End Try
        End Function

#End Region

    End Class

End Namespace
