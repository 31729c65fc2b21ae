Imports NormeVia.ViewModels.Base
Imports PosExtensions.Utilities
Imports LormeTia
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.Enums
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle

    Partial Public Class SettleScreenViewModel

        Inherits BaseViewModel

        Public Async Function AmountTenderedTransactionProcess(Optional ByVal isExactChangeFromOrderEntryScreen As Boolean = False, Optional ByVal isConfirmed As Boolean = False) As Task

            Try

                ' The discount is worked out from the full balance before anything else, because
                ' both the change due and the amount applied to the order are measured against the
                ' discounted balance.
                Dim cashDiscountAmount = Await CalculateCashDiscount(CurrentOrder.BalanceDue)

                Dim balanceDueAfterDiscount = CurrentOrder.BalanceDue - cashDiscountAmount

                'Determines whether the use wants the exact change
                If isExactChangeFromOrderEntryScreen Then
                    'Set different cash tender type on order entry screen
                    SelectedTransactionType = _paymentMethodsAll.Where(Function(x) x.TransactionTypeId = Enums.PaymentMethods.Cash).FirstOrDefault()
                    ' For exact change, the amount tendered is set to the discounted balance, so
                    ' the check below finds no change due.
                    AmountTenderedText = balanceDueAfterDiscount
                End If

                AmountTenderedCompleteText = TT_AMOUNTTENDERED + " " + AmountTenderedText

                Dim changeDueScreenText As String
                Dim changeDueAmtScreenText As String

                If (AmountTenderedText - balanceDueAfterDiscount) > 0 Then
                    'The customer gave more than the balance due so there is change due
                    ChangeDueCompleteText = $"{TT_CHANGEDUE} {FormatCurrency(AmountTenderedText - balanceDueAfterDiscount)}"

                    'NOTE: This pole display output method ALSO writes the text to the politeness screen
                    PoleDisplayOutput(TT_CHANGEDUE, $"{FormatCurrency(AmountTenderedText - balanceDueAfterDiscount)}", False)
                    ' These values are kept so the same change text can be sent to the pole
                    ' display again after the order reloads.
                    changeDueScreenText = TT_CHANGEDUE
                    changeDueAmtScreenText = FormatCurrency(AmountTenderedText - balanceDueAfterDiscount)
                    ChangeDueBackground = "Red"
                Else
                    ChangeDueCompleteText = TT_NOCHANGEDUE
                    'NOTE: This pole display output method ALSO writes the text to the politeness screen
                    PoleDisplayOutput(TT_NOCHANGEDUE, String.Empty, False)
                    changeDueScreenText = TT_NOCHANGEDUE
                    changeDueAmtScreenText = String.Empty
                    ChangeDueBackground = Dataservice.AppTheme.AppThemeDark
                End If

                Dim amountDueToPayOrder As Double
                Dim amountForeignTendered As Double


                'If you wanted the exact change back then make the amount you tendered equal to the balance due.
                'The change the UI shows for back is the difference between what tendered and what the balance was & that difference
                'is more of a formality for what the user will actually pay the employee and not for the register.


                'Use this field for amountDueToPayOrder when using the US dollar

                If AmountTenderedText > balanceDueAfterDiscount Then
                    ' The amount applied never exceeds the discounted balance. For example, a
                    ' balance of 20 with a discount of 1 and 25 tendered applies 19 and leaves 6
                    ' in change.
                    amountDueToPayOrder = balanceDueAfterDiscount
                Else
                    amountDueToPayOrder = CDbl(AmountTenderedText)
                End If

                'use this field for amount tendered
                amountForeignTendered = CDbl(AmountTenderedText)

                'The foreign currency is used for the actual amount tendered.
                If SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.ForeignCurrency Then
                    ' Only the first currency whose id matches is used. If none matches, the
                    ' amounts stay in local currency.
                    For Each item As ForeignCurrency In ForeignCurrencyList
                        If item.ForeignCurrencyId = _SelectedForeignCurrencyId Then
                            If item.ExchangeRate > 0 Then
                                ' The tendered text is divided by the rate. For example, 100 at a
                                ' rate of 1.25 gives 80. A rate of zero or below leaves the raw
                                ' tendered amount in place.
                                amountForeignTendered = Double.Parse(_AmountTenderedText, Globalization.NumberStyles.Currency) / item.ExchangeRate
                            End If

                            ' This cap uses the undiscounted balance, not balanceDueAfterDiscount.
                            If amountForeignTendered > CurrentOrder.BalanceDue Then
                                amountDueToPayOrder = CurrentOrder.BalanceDue
                            Else
                                amountDueToPayOrder = amountForeignTendered
                            End If

                            'If you wanted the exact change back then make the amount you tendered equal to the balance due.
                            'The change the UI shows for back is the difference between what tendered and what the balance was & that difference
                            'is more of a formality for what the user will actually pay the employee and not for the register.

                            SetForeignExchangeConfirmation(amountDueToPayOrder)

                            Exit For

                        End If
                    Next
                End If

                ' Only values 1 and 2 from the user are kept. Any other value falls back to drawer
                ' 1.
                Dim cashDrawerAssignment As Integer = 1

                'Receipt goes to assigned register unless cash drawer assignment is set to specific register receipts
                If CurrentUser.CashDrawerAssignment = 1 Or CurrentUser.CashDrawerAssignment = 2 Then
                    cashDrawerAssignment = CurrentUser.CashDrawerAssignment
                End If

                'Cash Discount Text Message Update
                If SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.Cash Then

                    ' For cash with a discount, this replaces the change text set earlier with one
                    ' based on the capped amount applied.
                    If cashDiscountAmount > 0.0 Then

                        ChangeDueCashDiscountText = $"{TT_CHANGEDUEINCLUDES} {FormatCurrency(cashDiscountAmount)} {TT_CASHDISCOUNT}"

                        If (amountForeignTendered - amountDueToPayOrder) > 0 Then
                            ChangeDueCompleteText = $"{TT_CHANGEDUE} {FormatCurrency(amountForeignTendered - amountDueToPayOrder)}"
                        Else
                            ChangeDueCompleteText = TT_NOCHANGEDUE
                        End If

                    Else
                        ChangeDueCashDiscountText = String.Empty
                    End If
                End If

                Dim transStatus As TransactionStatus

                ' The payment is saved before the receipt and the reload, so a failure in the
                ' later steps still leaves it saved.
                transStatus = Await HttpClient.SaveTransaction(SelectedTransactionType.TransactionTypeId,
                                                               amountDueToPayOrder,
                                                               amountForeignTendered,
                                                               0,
                                                               0,
                                                               CurrentOrder,
                                                               cashDrawerAssignment,
                                                               AutoSettleFractionalBalance,
                                                               AutoSettleOrdersWithNoTransactions,
                                                               0,
                                                               cashDiscountAmount,
                                                               0)

                ' The customer receipt is triggered only when the save reports the order as
                ' settled.
                If transStatus.IsSettled Then
                    'Print now that auto settle is done in cloud
                    MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)
                End If

                'Cash Drawer Start & Stop & Receipt Processing
                Await ReceiptCashDrawerThirdParty()

                ' Exact change from order entry skips the reload, the orders message and the final
                ' pole update.
                If isExactChangeFromOrderEntryScreen = False Then
                    'Refreshes the order being worked on so that if there is cash discount the customer receives the correct cash discount amount.
                    Await LoadOrder(CurrentOrder.OrderId.GetValueOrDefault, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)
                    WeakReferenceMessenger.Default.Send(New GetOrdersMessage())
                    FinishUpVisible = True
                    'Until consolidate method is called this has to change the politeness screen.
                    PoleDisplayOutput(changeDueScreenText, changeDueAmtScreenText, False)
                End If

            Catch ex As Exception
                ' Any exception is logged and swallowed, so callers always see the task complete
                ' without error.
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function ChequeNumberPadClicked(ByVal buttonId As Integer) As Task

            Try

                ' Any earlier amount error is hidden on every key press.
                ChequeAmountErrorVisible = False

                ' Enter processes the cheque only when the fields pass verification. Either way,
                ' no digit is added.
                If buttonId = 100 Then
                    'Enter button clicked
                    If ChequeVerifyFields() Then
                        Await ChequeTransactionProcess()
                    End If

                    Exit Function

                ElseIf buttonId = 99 Or buttonId = 199 Or buttonId = 299 Then

                    'Backspace or the clear button clicked
                    Select Case buttonId
                        Case 99
                            ' Each edit key also switches input to its own field, so the next
                            ' digit goes there.
                            _ChequeMode = eSettleScreenChequeMode.ChequeNumber
                            ' This guard makes backspace on an empty cheque number do nothing.
                            If ChequeNumberText.Length > 0 Then
                                ChequeNumberText = Strings.Left(ChequeNumberText, ChequeNumberText.Length - 1)
                            End If

                        Case 199
                            _ChequeMode = eSettleScreenChequeMode.GratuityAmount
                            ChequeGratuityText = String.Empty

                        Case 299
                            _ChequeMode = eSettleScreenChequeMode.ChequeAmount
                            ChequeTotalText = String.Empty

                    End Select

                    ' The backgrounds are refreshed so the active field matches the mode just set.
                    ChequeSetTextBackground()

                    Exit Function

                End If

                Select Case _ChequeMode

                    Case eSettleScreenChequeMode.ChequeNumber
                        ' The cheque number has no length limit, unlike the two amount fields.
                        ChequeNumberText = ChequeNumberText & buttonId.ToString

                    Case eSettleScreenChequeMode.GratuityAmount
                        Dim currentInput As String = String.Empty
                        ' Digits past _numberPadInputLimit are ignored.
                        If Len(ChequeGratuityText) < _numberPadInputLimit Then
                            currentInput = ChequeGratuityText & buttonId.ToString
                            ' For a digit key from 0 to 9, adding 48 gives its character code. For
                            ' example, 7 + 48 = 55, which is "7".
                            ChequeGratuityText = _settleScreenClasses.CurrencyField(currentInput, buttonId + 48, False)
                        End If

                    Case eSettleScreenChequeMode.ChequeAmount
                        Dim currentInput As String = String.Empty
                        If Len(ChequeTotalText) < _numberPadInputLimit Then
                            currentInput = ChequeTotalText & buttonId.ToString
                            ChequeTotalText = _settleScreenClasses.CurrencyField(currentInput, buttonId + 48, False)
                        End If

                End Select

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class

End Namespace
