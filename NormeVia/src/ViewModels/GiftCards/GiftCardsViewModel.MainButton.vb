' Handles presses on the gift card screen, keyed by a lowercased button id. Mode buttons clear the
' card fields, set the panel visibility flags and record both ScreenMode and the pending
' _GiftEPayTranCode. Digit and control ids ("88", "99", "100", "502") drive a number pad whose
' text goes to AmountText or CardNumberText, depending on _numberPadMode. The remaining ids hand
' off to log loading, voids, printing, settling or ContinueTransaction. Some branches call
' MainButtonClicked to reuse another button's setup, and any exception is logged and swallowed.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Enums
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Settle
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports ServiceReferences


Namespace ViewModels.GiftCards
    Partial Public Class GiftCardsViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' Matching is case-insensitive because the id is lowercased first. A Nothing id throws
        ''' inside the Try and is only logged, so the screen stays as it was.
        ''' </summary>
        Public Async Function MainButtonClicked_ToDelete(buttonId As String) As Task
            Try
                Select Case buttonId.ToLower
                    ' Matched only so the press is ignored; no state changes.
                    Case "overrideduplicate"

                    ' Starts a fresh activation. It clears the card and amount, re-enables
                    ' swiping, and shows both the amount and expiry fields.
                    Case "giftcardactivate"
                        SettleButtonVisible = False
                        ResponseVisible = False
                        InputMethodArrowVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardStatusVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = True
                        ' When cards never expire this shows TT_NEVER. Otherwise it shows today
                        ' plus _giftCardValidDays days as a short date, so a value of 30 shows the
                        ' date 30 days from now.
                        ExpiresText = If(_giftCardsNeverExpire, TT_NEVER, FormatDateTime(DateAdd(DateInterval.Day, _giftCardValidDays, Now), DateFormat.ShortDate))
                        ExpiresFieldVisible = True
                        AmountText = ""
                        ScreenMode = eGiftCardScreenMode.Activate
                        _GiftEPayTranCode = eGIFTePayTranCode.Activation

                    ' Unlike activation, ExpiresText is not recomputed here, so the expiry field
                    ' keeps whatever text it last held.
                    Case "giftcardaddvalue"
                        SettleButtonVisible = False
                        InputMethodArrowVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardStatusVisible = False
                        ResponseVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = True
                        ExpiresFieldVisible = True
                        ScreenMode = eGiftCardScreenMode.AddValue
                        _GiftEPayTranCode = eGIFTePayTranCode.Reload

                    ' Return maps to the ReissueLoadBalance mode and transaction code, and hides
                    ' the expiry field because no new expiry is entered.
                    Case "giftcardreturn"
                        SettleButtonVisible = False
                        InputMethodArrowVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardStatusVisible = False
                        ResponseVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = True
                        ExpiresFieldVisible = False
                        ScreenMode = eGiftCardScreenMode.ReissueLoadBalance
                        _GiftEPayTranCode = eGIFTePayTranCode.ReissueLoadBalance
                    ' Cash out, deactivate and status need only a card, so the amount and expiry
                    ' fields are hidden and the input method arrow is shown.
                    Case "giftcardcashout"
                        InputMethodArrowVisible = True
                        SettleButtonVisible = False
                        ResponseVisible = False
                        GiftCardStatusVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = False
                        ExpiresFieldVisible = False
                        ScreenMode = eGiftCardScreenMode.SurrenderCard
                        _GiftEPayTranCode = eGIFTePayTranCode.CashOut
                    ' Deactivation is recorded with the Void transaction code.
                    Case "deactivate"
                        InputMethodArrowVisible = True
                        SettleButtonVisible = False
                        ResponseVisible = False
                        GiftCardStatusVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = False
                        ExpiresFieldVisible = False
                        ScreenMode = eGiftCardScreenMode.Deactivate
                        _GiftEPayTranCode = eGIFTePayTranCode.Void
                    Case "giftcardstatus"
                        InputMethodArrowVisible = True
                        SettleButtonVisible = False
                        GiftCardServiceLogVisible = False
                        GiftCardStatusVisible = False
                        ResponseVisible = False
                        GiftCardStatusVisible = False
                        GiftCardCanSwipe = True
                        ActiveGiftCardInfo = New GiftCard()
                        CardNumberText = ""
                        AmountText = ""
                        AmountFieldVisible = False
                        ExpiresFieldVisible = False
                        ScreenMode = eGiftCardScreenMode.CardStatus
                        _GiftEPayTranCode = eGIFTePayTranCode.GetStatus
                    Case "giftcardservicelog"
                        ' The log is fetched before the panel is made visible, so the panel opens
                        ' with fresh entries.
                        Await GetGiftCardServerLog()
                        GiftCardStatusVisible = False
                        GiftCardLogVoidConfirmVisible = False
                        GiftCardServiceLogVisible = True
                        SettleButtonVisible = False
                        ResponseVisible = False
                        InputMethodArrowVisible = False
                        ScreenMode = eGiftCardScreenMode.ServiceLog
                    ' Turning swiping off while the pad is open makes the pad the only input for
                    ' the card number.
                    Case "giftcardnumber"
                        GiftCardCanSwipe = False
                        _numberPadMode = NumberPadMode.Cardnumber
                        NumberPadText = ""
                        NumberPadHeader = TT_ENTERTHEGIFTCARDNUMBER
                        NumberPadErrorVisible = False
                        NumberPadVisible = True
                    ' Only blocks swiping; no number pad is opened for the expiry.
                    Case "giftcardexpires"
                        GiftCardCanSwipe = False
                    Case "giftcardamount"
                        GiftCardCanSwipe = False
                        _numberPadMode = NumberPadMode.Amount
                        NumberPadText = ""
                        NumberPadHeader = TT_ENTERTHEGIFTCARDAMOUNT
                        NumberPadErrorVisible = False
                        NumberPadVisible = True
                    Case "giftepayvoidkeyboardconfirm", "giftepayvoidswipeconfirm"
                        ' A selected transaction whose TranCode is exactly "Reload" is voided as
                        ' GiftVoidReload. Any other value is voided as GiftVoidActivate.
                        _GiftEPayTranCode = If(SelectedTransaction.TranCode = "Reload", eGIFTePayTranCode.GiftVoidReload, eGIFTePayTranCode.GiftVoidActivate)
                        ' The first argument compares the original buttonId, not the lowered one.
                        ' It is True only for the exact lowercase swipe id.
                        Await ProcessGiftEPay(buttonId = "giftepayvoidswipeconfirm", _GiftEPayTranCode, SelectedTransaction)

                    Case "giftepayvoidcancel"
                        ' Cancelling a void reruns the service log button, which reloads the log
                        ' and shows it again.
                        Await MainButtonClicked("giftcardservicelog")

                    Case "hideerror"
                        GiftCardCanSwipe = True
                        ErrorVisible = False
                    ' Closes the gift card screen. It then broadcasts a message so user action
                    ' buttons refresh, and reloads the orders list with argument 0.
                    Case "finished"
                        GiftCardCanSwipe = False
                        ResponseVisible = False
                        MainWindowRef().HideCenterScreens()
                        MainWindowRef().GiftCardsVisible = False
                        WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())
                        OrdersListRef.GetOrdersCommand.Execute(0)
                    Case "statusfinished"
                        ' Resets the screen to activation mode before hiding the status panel.
                        Await MainButtonClicked("giftcardactivate")
                        GiftCardStatusVisible = False
                    Case "printreceipt"
                        Await PrintCustomerReceipt(OrderIdToPrint)
                    Case "printstatus"
                        Await PrintStatus()

                    Case "giftcarddisable"
                        Await EnableDisableCard()

                    Case "giftcardsettle"
                        ' If SettleOrderId has no value, GetValueOrDefault passes 0 as the order
                        ' id. The settle screen is made visible only after LoadOrder finishes.
                        Await SettleScreenRef.LoadOrder(ActiveGiftCardInfo.SettleOrderId.GetValueOrDefault(), CurrentUser.UserId, 1, False, 0, False, False, False)
                        MainWindowRef.SettleVisible = True
                        MainWindowRef.GiftCardsVisible = False
                    Case "continue", "continuekeyboardentry"
                        Await ContinueTransaction(buttonId)

                    ' "88" closes the pad without committing, and "99" clears its text.
                    Case "88"
                        NumberPadVisible = False
                    Case "99"
                        NumberPadText = ""
                    ' "100" commits the pad text. With _numberPadMode set to Amount, "1250" goes
                    ' to AmountText; in any other mode it goes to CardNumberText. Empty or
                    ' non-numeric text fails IsNumeric, so the error shows and the pad stays open.
                    Case "100"
                        NumberPadErrorVisible = False
                        If IsNumeric(NumberPadText) Then
                            If _numberPadMode = NumberPadMode.Amount Then
                                AmountText = NumberPadText
                            Else
                                CardNumberText = NumberPadText
                            End If
                            NumberPadVisible = False
                        Else
                            NumberPadErrorVisible = True
                        End If
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                        If _numberPadMode = NumberPadMode.Amount Then
                            ' Amount digits stop at NumberPadInputLimit characters and are
                            ' reformatted by CurrencyField on every press. buttonId + 48 turns the
                            ' digit into its character code, so "5" gives 53.
                            If Len(NumberPadText) < NumberPadInputLimit Then
                                NumberPadText = PosExtensions._settleScreenClasses.CurrencyField(_NumberPadText & buttonId.ToString(), buttonId + 48, False)
                            End If
                        Else
                            ' Card number digits are appended unformatted, up to 25 characters.
                            If Len(NumberPadText) < 25 Then
                                NumberPadText &= buttonId.ToString()
                            End If
                        End If
                    ' Switches the pad to card number mode without clearing NumberPadText.
                    Case "502"
                        _numberPadMode = NumberPadMode.Cardnumber

                End Select
            Catch ex As Exception
                ' The error is logged and not rethrown, so callers awaiting this method see a
                ' normal completion.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class

End Namespace
