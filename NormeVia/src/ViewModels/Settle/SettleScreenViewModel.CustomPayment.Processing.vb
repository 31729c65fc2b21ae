' Handles three settlement-screen payment flows: a custom payment keyed in on a number pad, an
' exact-cash payment started from order entry, and choosing how a gift card payment is handled.
' Number pad presses edit one of three text fields, chosen by customPaymentMode. The enter key
' checks the fields and then runs CustomPaymentTransactionProcess. That method saves the
' transaction through HttpClient, stores the authorization code against the returned transaction
' id, runs receipt and cash drawer handling, reloads the order and tells listeners to refresh.
' Exceptions are written to ErrorLog instead of being passed to the caller.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.Extensions.Pos
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Settle
Imports CloudClient.Services
Imports SettingsHelpers
Imports System.Globalization
Imports PosExtensions.Utilities
Imports Microsoft.AppCenter.Analytics
Imports MobileEntities.Enums
Imports PosExtensions
Imports PosExtensions.Extensions.Device
Imports NormeVia.Scripting
Imports Microsoft.VisualBasic
Imports CommunityToolkit.Mvvm.Messaging

Namespace ViewModels.Settle

    Partial Public Class SettleScreenViewModel
        Inherits BaseViewModel

#Region " CUSTOM PAYMENT "
        ''' <summary>
        ''' Every press first clears all three field error flags, so an old validation error
        ''' disappears on the next key.
        ''' </summary>
        Private Async Function CustomPaymentNumberPadClicked(ByVal buttonId As Integer) As Task
            Try
                CustomPaymentCurrencyFieldErrorVisible = False
                CustomPaymentTextFieldErrorVisible = False
                CustomPaymentTotalAmountFieldErrorVisible = False

                ' Button 100 submits. The transaction runs only if CustomPaymentVerifyFields
                ' passes.
                If buttonId = 100 Then
                    If CustomPaymentVerifyFields() Then
                        Await CustomPaymentTransactionProcess()
                    End If
                ElseIf buttonId = 99 Or buttonId = 199 Or buttonId = 299 Then
                    ' Each clear key also switches customPaymentMode, so digits pressed afterwards
                    ' go to that field. Button 99 removes only the last character of the text
                    ' field, while 199 and 299 empty the whole currency or total field.
                    Select Case buttonId
                        Case 99
                            Me.customPaymentMode = eSettleScreenCustomPaymentMode.CustomPaymentTextField
                            If Me.CustomPaymentTextField.Length > 0 Then
                                Me.CustomPaymentTextField = Left(Me.CustomPaymentTextField, Me.CustomPaymentTextField.Length - 1)
                            End If
                        Case 199
                            Me.customPaymentMode = eSettleScreenCustomPaymentMode.CustomPaymentCurrencyField
                            Me.CustomPaymentCurrencyField = String.Empty
                        Case 299
                            Me.customPaymentMode = eSettleScreenCustomPaymentMode.CustomPaymentTotalField
                            Me.CustomPaymentTotalField = String.Empty
                    End Select

                    CustomPaymentSetTextBackground()
                Else
                    Dim field As String = String.Empty

                    ' Any other id is treated as a digit and added to the field picked by the
                    ' current mode.
                    Select Case Me.customPaymentMode
                        Case eSettleScreenCustomPaymentMode.CustomPaymentTextField
                            ' The text field has no length check, so digits are appended without
                            ' limit.
                            Me.CustomPaymentTextField += buttonId.ToString
                        Case eSettleScreenCustomPaymentMode.CustomPaymentCurrencyField
                            field = Me.CustomPaymentCurrencyField
                            ' The limit is checked on the stored field text before the digit is
                            ' added. buttonId + 48 is the ASCII code of the digit character, so
                            ' button 7 passes 55, which is '7'.
                            If Len(field) < Me._numberPadInputLimit Then
                                field += buttonId.ToString
                                Me.CustomPaymentCurrencyField = _settleScreenClasses.CurrencyField(field, buttonId + 48, False)
                            End If

                        Case eSettleScreenCustomPaymentMode.CustomPaymentTotalField
                            field = Me.CustomPaymentTotalField
                            If Len(field) < Me._numberPadInputLimit Then
                                field += buttonId.ToString
                                Me.CustomPaymentTotalField = _settleScreenClasses.CurrencyField(field, buttonId + 48, False)
                            End If
                    End Select
                End If
            Catch ex As Exception
                ' Errors are only logged, so the caller cannot tell that the key press failed.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' The auth code comes from the text field and the net payment from the currency field;
        ''' either one becomes 0 when it is not numeric. The arrears amount is the total field minus
        ''' the net payment.
        ''' </summary>
        Public Async Function CustomPaymentTransactionProcess(Optional isConfirmed As Boolean = False) As Task
            Try
                Dim lauthCode As Integer = 0
                Dim larrearsAmount As Double = 0
                Dim lnetPayment As Double = 0

                Me.FinishUpVisible = True

                If IsNumeric(Me.CustomPaymentTextField) Then
                    ' The numeric string is converted to Integer implicitly.
                    lauthCode = Me.CustomPaymentTextField
                Else
                    lauthCode = 0
                End If

                If IsNumeric(Me.CustomPaymentCurrencyField) Then
                    lnetPayment = Me.CustomPaymentCurrencyField
                Else
                    lnetPayment = 0
                End If

                ' Example: total "50" and currency "30" give arrears of 20. A non-numeric total
                ' makes CDbl throw, so execution jumps to the catch and nothing is saved.
                larrearsAmount = CDbl(Me.CustomPaymentTotalField) - lnetPayment
                Me.AmountTenderedCompleteText = Me.TT_CHARGEAMOUNT + " " + FormatCurrency(CDbl(Me.CustomPaymentTotalField).ToString)
                Me.ChangeDueCompleteText = Me.TT_TRANSACTIONSAVED
                Me.ChangeDueBackground = Me.Dataservice.AppTheme.AppThemeDark

                ''set up the miscpayment information
                Dim miscPaymentTransactionType As Integer = 0
                ' The returned status supplies the settled flag and the transaction id used in the
                ' next steps.
                Dim transactionStatus As TransactionStatus = Await Me.HttpClient.SaveTransaction(Me.SelectedTransactionType.TransactionTypeId, larrearsAmount, larrearsAmount, 0, lnetPayment, Me.CurrentOrder, Me.CurrentUser.CashDrawerAssignment, Me.AutoSettleFractionalBalance, Me.AutoSettleOrdersWithNoTransactions, 0, 0.0, miscPaymentTransactionType)

                ' The customer receipt is triggered only when the save reports the order as
                ' settled.
                If transactionStatus.IsSettled Then
                    MiscUtilities.ExternalTriggerCustomerReceipt(Me.CurrentOrder.OrderId.GetValueOrDefault)
                End If

                ' This call must come after the save, because the auth code is stored against the
                ' id the save returns.
                Await Me.HttpClient.TransactionSaveExtAuthCode(lauthCode, transactionStatus.TransactionId)

                Await Me.ReceiptCashDrawerThirdParty()

                ' The order is reloaded with its own cashier, drawer and quick-serve values. A
                ' nullable field with no value makes .Value throw, and the error is logged.
                Await Me.LoadOrder(Me.CurrentOrder.OrderId.GetValueOrDefault, Me.CurrentOrder.CashierUserId.Value, Me.CurrentOrder.CashDrawerId.Value, Me.CurrentOrder.QuickServe.Value, 0, False, Me.CurrentOrder.StayOnOrderEntryScreen.Value)

                ' Broadcast so any registered recipients refresh their order lists.
                WeakReferenceMessenger.Default.Send(New GetOrdersMessage())

                ' The pole display shows the transaction type name and the formatted total.
                Me.PoleDisplayOutput(Me.SelectedTransactionType.TransactionType1, FormatCurrency(Me.CustomPaymentTotalField), False)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Records a cash payment for the order's full balance. Returns True after the save and
        ''' receipt steps, or False if any step throws.
        ''' </summary>
        Public Async Function ExactChangeCashOrderEntryScreenTransactionProcess() As Task(Of Boolean)
            Dim lnetPayment As Double = 0.0
            Dim larrearsAmount As Double = 0.0

            Try

                Me.SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.Cash
                ' The tendered text is set to the balance due, and every later comparison parses
                ' this text back with NumberStyles.Currency.
                Me._AmountTenderedText = Me.CurrentOrder.BalanceDue.ToString
                Me.AmountTenderedCompleteText = Me.TT_AMOUNTTENDERED.ToString + " " + Me._AmountTenderedText.ToString

                ' A positive difference shows the change due in red; otherwise it shows no change
                ' due on the theme's dark background.
                If Double.Parse(Me._AmountTenderedText, NumberStyles.Currency) - Me.CurrentOrder.BalanceDue > 0 Then
                    Me.ChangeDueCompleteText = Me.TT_CHANGEDUE.ToString + " " + FormatCurrency(Double.Parse(Me.AmountTenderedText, NumberStyles.Currency) - Me.CurrentOrder.BalanceDue).ToString
                    Me.PoleDisplayOutput(Me.TT_CHANGEDUE.ToString, FormatCurrency(Double.Parse(Me.AmountTenderedText, NumberStyles.Currency)), False)
                    Me.ChangeDueBackground = "Red"
                Else
                    Me.ChangeDueCompleteText = Me.TT_NOCHANGEDUE
                    Me.PoleDisplayOutput(Me.TT_NOCHANGEDUE, String.Empty, False)
                    Me.ChangeDueBackground = Me.Dataservice.AppTheme.AppThemeDark.ToString
                End If


                ' The net payment is capped at the balance due, while the arrears amount is the
                ' full tendered value. Example: tendered 20 against a balance of 15 gives net 15
                ' and arrears 20.
                If Double.Parse(Me.AmountTenderedText, NumberStyles.Currency) > Me.CurrentOrder.BalanceDue Then
                    lnetPayment = Me.CurrentOrder.BalanceDue
                Else
                    lnetPayment = Double.Parse(Me.AmountTenderedText, NumberStyles.Currency)
                End If

                larrearsAmount = Double.Parse(Me.AmountTenderedText, NumberStyles.Currency)

                Dim cashDiscountAmount As Double = 0.0
                Dim creditCardFeeAmount As Double = 0.0

                ' The type was set to Cash above, so the cash discount is calculated on the net
                ' payment.
                If Me.SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.Cash Then
                    'cash transaction
                    cashDiscountAmount = Await Me.CalculateCashDiscount(lnetPayment)
                ElseIf Me.SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.Credit Then
                    'credit card payment
                    creditCardFeeAmount = Await Me.GetNumericSetting("CreditCardProcessingFees") * 0.01 * lnetPayment
                End If


                ' Saves the net payment, the arrears amount, the cash discount and the card fee in
                ' a single call.
                Dim transactionStatus As TransactionStatus = Await Me.HttpClient.SaveTransaction(Me.SelectedTransactionType.TransactionTypeId, lnetPayment, larrearsAmount, 0, 0.0, Me.CurrentOrder, Me.CurrentUser.CashDrawerAssignment, Me.AutoSettleFractionalBalance, Me.AutoSettleOrdersWithNoTransactions, 0, cashDiscountAmount, creditCardFeeAmount)

                If transactionStatus.IsSettled Then
                    MiscUtilities.ExternalTriggerCustomerReceipt(Me.CurrentOrder.OrderId.GetValueOrDefault)
                End If

                ' Unlike the custom payment flow, this path does not reload the order or broadcast
                ' GetOrdersMessage.
                Await Me.ReceiptCashDrawerThirdParty()

                Return True

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

#Region " GIFT CARD PROCESSING "
        ''' <summary>
        ''' Chooses gift card handling from GiftCardMethod. PaintCloud awaits local processing,
        ''' CloudOnly starts cloud processing without awaiting it, NETePay only shows its method
        ''' panel, and any other value does nothing.
        ''' </summary>
        Private Async Function GiftCardTransactionProcess() As Task
            Try

                Dim lgiftcardmode = GiftCardMethod()

                Select Case lgiftcardmode
                    Case eGiftCardMethod.PaintCloud
                        Await GiftCardTransactionProcessLocal()

                    Case eGiftCardMethod.CloudOnly
                        Me.GiftCardTransactionProcessCloud()

                    Case eGiftCardMethod.NETePay
                        Me.NETePayGiftCardMethodVisible = True

                    Case Else

                End Select
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class

End Namespace
