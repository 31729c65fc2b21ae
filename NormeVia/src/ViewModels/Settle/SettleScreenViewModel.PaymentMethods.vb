' Loads the six currency preset buttons from numeric settings and configures the settle screen
' when a payment method is chosen. LoadPresets reads each preset, labels it with the current
' culture's currency symbol and shows only presets above zero. PaymentMethodSelected looks up the
' chosen transaction type in _paymentMethodsAll, which it stores in SelectedTransactionType. It
' clears input left from any earlier choice and then, by id, fills one entry panel's texts from
' that type and CurrentOrder. For most ids it then shows that panel in place of the method list.
' Both methods log and swallow exceptions rather than letting them reach the caller.
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers
Imports System.Globalization
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.Enums
Imports LormeTia.StandardMessages

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Presets"


    Private Async Function LoadPresets() As Task
        Try

            Me.Preset1Value = Await Me.GetNumericSetting("CurrencyPreset1")
            ' Plain concatenation uses the value's default string form, not currency formatting,
            ' so a value of 20 with symbol "$" gives "$20".
            Me.Preset1Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset1Value
            ' A preset of zero or less hides its button.
            Me.Preset1Visible = (Me.Preset1Value > 0)
            Me.Preset2Value = Await Me.GetNumericSetting("CurrencyPreset2")
            Me.Preset2Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset2Value
            Me.Preset2Visible = (Me.Preset2Value > 0)
            Me.Preset3Value = Await Me.GetNumericSetting("CurrencyPreset3")
            Me.Preset3Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset3Value
            Me.Preset3Visible = (Me.Preset3Value > 0)
            Me.Preset4Value = Await Me.GetNumericSetting("CurrencyPreset4")
            Me.Preset4Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset4Value
            Me.Preset4Visible = (Me.Preset4Value > 0)
            Me.Preset5Value = Await Me.GetNumericSetting("CurrencyPreset5")
            Me.Preset5Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset5Value
            Me.Preset5Visible = (Me.Preset5Value > 0)
            Me.Preset6Value = Await Me.GetNumericSetting("CurrencyPreset6")
            Me.Preset6Text = NumberFormatInfo.CurrentInfo.CurrencySymbol & Me.Preset6Value
            Me.Preset6Visible = (Me.Preset6Value > 0)
            Me.NextCurrencyAmountText = $"{TT_NEXT} {NumberFormatInfo.CurrentInfo.CurrencySymbol} {TT_AMOUNT}"


            Me.SetPresetsButtonText(NumberFormatInfo.CurrentInfo.CurrencySymbol)

        Catch ex As Exception
            ' Settings are assigned one by one, so presets read before a failure keep their new
            ' values while later ones keep their old ones.
            ErrorLog.WriteErrorLog(ex, "LoadPresets")
        End Try

    End Function
#End Region

    Private Async Function PaymentMethodSelected(transactionTypeId As Integer) As Task
        Try
            ' If no entry has this id, SelectedTransactionType becomes Nothing, and the cases
            ' below that build headers from it throw into the Catch after the resets have run.
            Me.SelectedTransactionType = _paymentMethodsAll.Where(Function(tty) tty.TransactionTypeId = transactionTypeId).FirstOrDefault
            Me.PrintAccountSummaryEnabled = True

            ' Clears entry state from a previously selected method so the new panel starts empty.
            Me.IDEnteredErrorVisible = False
            Me.IDEnteredText = String.Empty
            Me.ChequeNumberText = String.Empty
            Me.ChequeGratuityText = String.Empty
            Me.ChequeTotalText = String.Empty
            Me.ManualCreditResetFields()

            Me.SelectedPaymentMethodIcon = PosExtensions.Utilities.XamlPathConstants.XamlPathPaymentMethodButtonIcon(transactionTypeId)
            Me.SetPresetsButtonText(NumberFormatInfo.CurrentInfo.CurrencySymbol)
            Me.AmountTenderedErrorVisible = False
            ' GetValueOrDefault turns a missing split into 0, so presets stay on for no split or a
            ' split of 1 and go off for 2 or more; some cases below turn them off regardless.
            Me.AmountTenderedPresetsEnabled = (Me.CurrentOrder.Split.GetValueOrDefault <= 1)
            Me.AmountTenderedText = String.Empty
            Me.CreditManualEnterButtonEnabled = True

            ' Only the first matching Case runs, so the open-ended custom range at the end catches
            ' only ids not matched by the named methods.
            Select Case transactionTypeId
                Case Enums.PaymentMethods.Cash
                    Me.AmountTenderedHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.AmountTenderedEnterAmountText = TT_ENTERTHEAMOUNTTENDERED
                    Me.AmountTenderedVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.Credit
                    ' Only the manual-entry processing method opens a panel here; any other method
                    ' leaves the method list showing.
                    Select Case ccMethod()
                        Case CreditCardHelpers.tCCProcessingMethod.ManualEnter
                            ' The gratuity field starts at zero and the total shows the full
                            ' balance due, so the panel opens ready to charge the whole balance.
                            Me.CreditManualGratuityText = PosExtensions._settleScreenClasses.CurrencyField("0", 48, False)
                            Me.CreditManualTotalText = FormatCurrency(Me.CurrentOrder.BalanceDue)
                            Me.CreditManualHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                            Me.CreditManualVisible = True
                            Me.PaymentMethodsVisible = False
                    End Select

                Case Enums.PaymentMethods.DebitCard
                    Me.CreditManualGratuityText = PosExtensions._settleScreenClasses.CurrencyField("0", 48, False)
                    Me.CreditManualTotalText = FormatCurrency(Me.CurrentOrder.BalanceDue)
                    Me.CreditManualHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.CreditManualVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.GiftCard
                    ' Presets stay off for gift cards whatever the split count.
                    Me.AmountTenderedPresetsEnabled = False
                    Me.SelectedPaymentMethodHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.SelectedPaymentMethodEnterIDText = $"{TT_ENTERTHEGIFTCARDIDORSWIPETHECARD}"
                    Me.PaymentMethodsVisible = False

                    ' When the preset-amount option is on, the tendered amount is pre-filled with
                    ' the full balance due.
                    If _giftCardPaymentPresetAmount = True Then
                        Me.AmountTenderedText = FormatCurrency(Me.CurrentOrder.BalanceDue)
                    End If
                    ' BIN-based methods ask for the card id first; every other method goes
                    ' straight to amount entry with the balance due recorded as the upper limit.
                    If GiftCardMethod() = eGiftCardMethod.BINLookup Or GiftCardMethod() = eGiftCardMethod.BINType1 Then
                        Me.EnterIDVisible = True
                    Else
                        Me.AmountTenderedHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                        Me.AmountTenderedEnterAmountText = $"{TT_ENTERTHEAMOUNT} ({TT_UPTO} {FormatCurrency(Me.CurrentOrder.BalanceDue)})"
                        ' This cap is kept so later amount handling can compare against the
                        ' balance due at selection time.
                        Me.GiftCardMaximumAmountTendered = Me.CurrentOrder.BalanceDue
                        Me.AmountTenderedVisible = True
                        Me.EnterIDVisible = False
                    End If

                Case Enums.PaymentMethods.GiftCertificate
                    ' Gift certificates use fixed labels instead of the transaction type's name,
                    ' so this case never reads SelectedTransactionType.
                    Me.SelectedPaymentMethodHeaderText = TT_GIFTCERTIFICATE
                    Me.SelectedPaymentMethodEnterIDText = TT_ENTERTHEGIFTCERTIFICATEID
                    Me.AmountTenderedHeaderText = TT_GIFTCERTIFICATE
                    Me.AmountTenderedEnterAmountText = TT_ENTERTHEGIFTCERTIFICATEAMOUNT
                    Me.AmountTenderedVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.RoomCharge
                    ' Room charges are passed to whichever recipient is registered for
                    ' RoomChargeMessage; a missing order id is sent as 0.
                    Dim myPayment As New RoomChargeMessage
                    myPayment.OrderId = Me.CurrentOrder.OrderId.GetValueOrDefault
                    myPayment.BalanceDue = Me.CurrentOrder.BalanceDue
                    ' No visibility flag changes in this case, so the payment method list stays on
                    ' screen.
                    WeakReferenceMessenger.Default.Send(Of RoomChargeMessage)(myPayment)

                Case Enums.PaymentMethods.ForeignCurrency
                    ' Foreign currency turns presets off and opens its own panel.
                    Me.AmountTenderedPresetsEnabled = False
                    Me.ForeignCurrencyVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.CustomerAccount
                    ' The filter is cleared so the account list opens unfiltered.
                    Me.CustomerAccountsFilterText = String.Empty
                    Me.CustomerAccountTransactionHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.CustomerAccountsVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.MobilesByMosambee, Enums.PaymentMethods.MobilesListener,
                    Enums.PaymentMethods.MobilesiPay, Enums.PaymentMethods.MobileCashNet

                Case Enums.PaymentMethods.Cheque
                    Me.ChequeHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.ChequeVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.LoyaltyCard
                    ' Loyalty cards always start with id entry, with presets turned off.
                    Me.AmountTenderedPresetsEnabled = False
                    Me.SelectedPaymentMethodHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.SelectedPaymentMethodEnterIDText = TT_ENTERTHELoyaltyCardIdORSWIPETHECARD
                    Me.EnterIDVisible = True
                    Me.PaymentMethodsVisible = False

                Case Enums.PaymentMethods.fuzio

                Case Enums.PaymentMethods.InRoomDining
                    ' In-room dining reuses the manual credit panel with the same zero gratuity
                    ' and full-balance total.
                    Me.CreditManualGratuityText = PosExtensions._settleScreenClasses.CurrencyField("0", 48, False)
                    Me.CreditManualTotalText = FormatCurrency(Me.CurrentOrder.BalanceDue)
                    Me.CreditManualHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"
                    Me.CreditManualVisible = True
                    Me.PaymentMethodsVisible = False

                Case Is > 19
                    'custom payment
                    Me.CustomPaymentCurrencyField = PosExtensions._settleScreenClasses.CurrencyField("0", 48, False)
                    ' Both custom entry fields start blank or zero, with the total set to the full
                    ' balance due.
                    Me.CustomPaymentTextField = ""
                    Me.CustomPaymentTotalField = FormatCurrency(Me.CurrentOrder.BalanceDue)
                    Me.CustomPaymentHeaderText = $"{Me.SelectedTransactionType.TransactionType1} {TT_TRANSACTION}"

                    'Default active field
                    If Me.SelectedTransactionType.TextFieldEnabled Then
                        ' The first active field is chosen in order: the text field if enabled,
                        ' else the currency field, else numeric entry.
                        Me.CustomPaymentSetActiveElement(eSettleScreenCustomPaymentMode.TextField)
                    ElseIf Me.SelectedTransactionType.CurrencyFieldEnabled Then
                        Me.CustomPaymentSetActiveElement(eSettleScreenCustomPaymentMode.CurrencyField)
                    Else
                        Me.CustomPaymentSetActiveElement(eSettleScreenCustomPaymentMode.Numeric)
                    End If

                    Me.CustomPaymentMethodVisible = True
                    Me.PaymentMethodsVisible = False

            End Select


        Catch ex As Exception
            ' The error is logged and swallowed, so any panel changes made before the failure stay
            ' as they are.
            ErrorLog.WriteErrorLog(ex, "PaymentMethodSelected")
        End Try
    End Function

    Public Async Function VerifyGiftCardCloudService(isLoyalty As Boolean, print As Boolean) As Task


    End Function

End Class
End Namespace
