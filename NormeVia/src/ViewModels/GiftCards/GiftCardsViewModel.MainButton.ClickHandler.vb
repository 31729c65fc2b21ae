' These handlers drive the gift card screen from button ids: they switch the screen between its
' work modes, run the on-screen number pad, and hand off to the service log, voids, printing,
' settlement and transaction processing. A mode button clears the current card and fields, then
' sets the screen mode and the ePay transaction code together. Those two values and _numberPadMode
' are shared state that later buttons read. For example, "100" commits the pad text to the amount
' or to the card number depending on _numberPadMode. ProcessCloudService builds a request from the
' screen fields, posts it, and catches the service's card through a messenger listener that lives
' only for that call.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Settle
Imports NormeVia.ViewModels.Tickets
Imports CloudClient
Imports CloudClient.DatabaseRoutines
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel
    Inherits BaseViewModel

#Region "MainButtonClicked"
    ''' <summary>
    ''' The id is lowercased, so matching ignores case. A Nothing id throws inside the Try and is
    ''' only logged. Every exception is logged and swallowed, so a caller awaiting this never sees a
    ''' failure. Some branches call this method again with another id.
    ''' </summary>
    Public Async Function MainButtonClicked(buttonId As String) As Task
        Try
            Dim lowerButtonId As String = buttonId.ToLower
            Select Case lowerButtonId
                Case "overrideduplicate"
                ' Every mode button resets the card, the amount and the status panes. Cashout,
                ' deactivate and status show the input arrow and hide the amount field. Only
                ' activate and add value show the expiry field.
                Case "giftcardactivate", "giftcardaddvalue", "giftcardreturn", "giftcardcashout", "deactivate", "giftcardstatus"

                    SettleButtonVisible = False
                    ResponseVisible = False

                    InputMethodArrowVisible = lowerButtonId = "giftcardcashout" Or lowerButtonId = "deactivate" Or lowerButtonId = "giftcardstatus"
                    GiftCardServiceLogVisible = False
                    GiftCardStatusVisible = False
                    GiftCardCanSwipe = True

                    ActiveGiftCardInfo = New GiftCard
                    CardNumberText = ""
                    AmountText = ""

                    AmountFieldVisible = lowerButtonId <> "giftcardcashout" And lowerButtonId <> "deactivate" And lowerButtonId <> "giftcardstatus"
                    ExpiresFieldVisible = lowerButtonId = "giftcardactivate" Or lowerButtonId = "giftcardaddvalue"
                    If lowerButtonId = "giftcardactivate" Then
                        ' With _giftCardValidDays at 365, the expiry shows the short date one year
                        ' from now. Cards that never expire show TT_NEVER instead.
                        ExpiresText = If(_giftCardsNeverExpire, TT_NEVER, FormatDateTime(DateAdd(DateInterval.Day, _giftCardValidDays, Now), DateFormat.ShortDate))
                    End If

                    ' Any id that reaches the last branch here is "giftcardstatus", so it gets
                    ' CheckBalance. Tracing "giftcardreturn" gives ReturnItem.
                    ScreenMode = If(lowerButtonId = "giftcardactivate", eGiftCardScreenMode.Activate,
                        If(lowerButtonId = "giftcardaddvalue", eGiftCardScreenMode.AddValue,
                        If(lowerButtonId = "giftcardreturn", eGiftCardScreenMode.ReturnItem,
                        If(lowerButtonId = "giftcardcashout", eGiftCardScreenMode.CashOut,
                        If(lowerButtonId = "deactivate", eGiftCardScreenMode.Deactivate, eGiftCardScreenMode.CheckBalance)))))

                    ' This chain runs alongside the ScreenMode chain and must stay in step with
                    ' it. Return maps to Liabdata and status maps to Balance1.
                    _GiftEPayTranCode = If(lowerButtonId = "giftcardactivate", eGIFTePayTranCode.ActivateDefault,
                        If(lowerButtonId = "giftcardaddvalue", eGIFTePayTranCode.AddValue,
                        If(lowerButtonId = "giftcardreturn", eGIFTePayTranCode.Liabdata,
                        If(lowerButtonId = "giftcardcashout", eGIFTePayTranCode.Cashout,
                        If(lowerButtonId = "deactivate", eGIFTePayTranCode.DeactivateCard, eGIFTePayTranCode.Balance1)))))

                Case "giftcardservicelog"
                    ' The log is awaited before its pane is shown, so the pane opens already
                    ' filled.
                    Await GetGiftCardServerLog()
                    GiftCardStatusVisible = False
                    GiftCardLogVoidConfirmVisible = False
                    GiftCardServiceLogVisible = True
                    SettleButtonVisible = False
                    ResponseVisible = False
                    InputMethodArrowVisible = False
                    ScreenMode = eGiftCardScreenMode.ServiceLog

                Case "giftcardnumber"
                    GiftCardCanSwipe = False
                    ' _numberPadMode decides where "100" writes the pad text and whether digits
                    ' are formatted as currency.
                    _numberPadMode = NumberPadMode.Cardnumber
                    NumberPadText = ""
                    NumberPadHeader = TT_ENTERTHEGIFTCARDNUMBER
                    NumberPadErrorVisible = False
                    NumberPadVisible = True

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
                    ' Log rows whose TranCode is "Reload" are voided with ReloadVoid and every
                    ' other row with Voidtran. The swipe flag is true only for the swipe confirm
                    ' button. If SelectedTransaction is Nothing, the exception is logged.
                    _GiftEPayTranCode = If(SelectedTransaction.TranCode = "Reload", eGIFTePayTranCode.ReloadVoid, eGIFTePayTranCode.Voidtran)
                    Await ProcessGiftEPay(lowerButtonId = "giftepayvoidswipeconfirm", _GiftEPayTranCode, SelectedTransaction)

                Case "giftepayvoidcancel"
                    ' Cancel re-runs the service log branch, which reloads the log and hides the
                    ' void confirmation.
                    Await MainButtonClicked("giftcardservicelog")

                Case "hideerror"
                    GiftCardCanSwipe = True
                    ErrorVisible = False

                Case "finished"
                    GiftCardCanSwipe = False
                    ResponseVisible = False

                    ' Closing the screen broadcasts a refresh of the user action buttons and
                    ' reloads the orders list.
                    MainWindowRef.HideCenterScreens()
                    MainWindowRef.GiftCardsVisible = False
                    WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage)
                    OrdersListRef.GetOrdersCommand.Execute(0)
                Case "statusfinished"
                    ' This resets the screen to activate mode, clearing the card and fields,
                    ' before the status pane is hidden.
                    Await MainButtonClicked("giftcardactivate")
                    GiftCardStatusVisible = False

                Case "printreceipt"
                    Await PrintCustomerReceipt(OrderIdToPrint, False, False, False, False, False, "", True)

                Case "printstatus"
                    Await PrintStatus()

                Case "giftcarddisable"
                    Await EnableDisableCard()

                Case "giftcardsettle"

                    ' The order that sold the value is loaded for settlement. A SettleOrderId with
                    ' no value loads order 0.
                    Await SettleScreenRef.LoadOrder(ActiveGiftCardInfo.SettleOrderId.GetValueOrDefault, CurrentUser.UserId, 1, False, 0, False, False, False)
                    MainWindowRef.SettleVisible = True
                    MainWindowRef.GiftCardsVisible = False

                Case "continue", "continuekeyboardentry"
                    Await ContinueTransaction(lowerButtonId)

                Case "88"
                    ' "88" closes the pad without committing the text, and "99" only clears it.
                    NumberPadVisible = False
                Case "99"
                    NumberPadText = ""
                Case "100"
                    NumberPadErrorVisible = False

                    ' Only numeric text is committed; in Amount mode "12.50" goes to AmountText,
                    ' otherwise the text goes to the card number. Non-numeric text keeps the pad
                    ' open and shows the error.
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
                        ' Amount entry stops once the text reaches NumberPadInputLimit. The digit
                        ' is appended to the backing field and CurrencyField reformats the result.
                        ' The second argument is the digit plus 48, so "7" gives 55.
                        If Len(NumberPadText) >= NumberPadInputLimit Then Exit Function

                        Dim newString = _NumberPadText + buttonId.ToString
                        NumberPadText = _settleScreenClasses.CurrencyField(newString, CInt(CDbl(buttonId) + 48), False)

                    Else
                        ' Card numbers are capped at 25 characters and digits are appended
                        ' unformatted.
                        If Len(NumberPadText) >= 25 Then Exit Function
                        NumberPadText = NumberPadText + buttonId.ToString
                    End If


                Case "502"
                    ' "502" switches the pad to card number entry without touching its text or
                    ' visibility.
                    _numberPadMode = NumberPadMode.Cardnumber
            End Select
        Catch ex As Exception
            ' Errors from any branch, including awaited calls, end here, and the screen stays as
            ' it was at the point of failure.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Sends the card on screen to the cloud service for the given work (activate, verify or print
    ''' its status, deactivate, or a gift transaction of the amount on screen), then shows the card
    ''' that the service answers with, or its error. The order that sold the value goes with it.
    ''' </summary>
    Private Async Function ProcessCloudService(functionType As CloudServiceTransactionType) As Task
        Try
            PleaseWaitVisible = True
            ' A non-numeric AmountText is sent as 0. Cards that never expire get a date 5000 days
            ' ahead. The order id comes from the previous _activeCard, or is 0 when there is none.
            Dim card As New Card With {
                .TrackData = CardNumberText,
                .MerchantId = Dataservice.MerchantId,
                .StoreId = Dataservice.StoreId,
                .PosStationId = Utilities.MiscUtilities.GetPosStationId(),
                .CashierName = CurrentUser.FullNameFirstLast,
                .PosUserName = CurrentUser.FullNameFirstLast,
                .InitialAmount = If(IsNumeric(AmountText), CDbl(AmountText), 0),
                .Expires = If(_giftCardsNeverExpire, DateAdd(DateInterval.Day, 5000, Now), DateAdd(DateInterval.Day, _giftCardValidDays, Now)),
                .LastPosOrderId = If(_activeCard Is Nothing, 0, _activeCard.LastPosOrderId)}
            Dim path As String
            Dim request As Object = card
            Select Case functionType
                Case CloudServiceTransactionType.ActivateGiftCard
                    path = "api/giftcardactivate"
                Case CloudServiceTransactionType.DeactivateCard
                    path = "api/giftcarddeactivate"
                Case CloudServiceTransactionType.GiftTransaction
                    path = "api/gifttransaction"
                    ' A gift transaction wraps the card with TransactionType 1 and a new RowGuid
                    ' on each call. Amount and order id fall back to 0.
                    request = New CloudClient.GiftCardTransaction With {.TrackData = card.TrackData, .MerchantId = card.MerchantId, .StoreId = card.StoreId,
                        .PosStationId = card.PosStationId, .CashierName = card.CashierName, .Amount = card.InitialAmount.GetValueOrDefault(),
                        .TransactionType = 1, .OrderId = card.LastPosOrderId.GetValueOrDefault(), .DateTimeStamp = Now, .RowGuid = Guid.NewGuid(), .Card = card}
                Case Else ' VerifyCard, PrintStatus
                    ' Any type not listed above also posts to the verify endpoint.
                    path = "api/giftcardverify"
            End Select

            ' The client hands the service's card to whoever listens for its results message, and
            ' returns only a status line.
            Dim answer As Card = Nothing
            ' A new object serves as the recipient, so this registration belongs to this call
            ' alone. Results for other transaction types are ignored. The Finally unregisters the
            ' listener even when the post throws.
            Dim listener As New Object
            WeakReferenceMessenger.Default.Register(Of CloudClient.Messaging.CloudClientShowResultsMessage)(listener, Sub(r, m) If m.TransactionType = functionType Then answer = m.Card)
            Dim status As String
            Try
                status = Await Dataservice.CloudServiceClient.PostRequest(functionType, path, Newtonsoft.Json.JsonConvert.SerializeObject(request))
            Finally
                WeakReferenceMessenger.Default.UnregisterAll(listener)
            End Try
            ' With no card, or an unsuccessful one, the service's message is shown, or the status
            ' line when no card came back. The active card is left unchanged.
            If answer Is Nothing OrElse Not answer.IsSuccessful.GetValueOrDefault() Then
                ShowError(If(answer?.ErrorMessage, status))
                Exit Function
            End If

            ' The order id sent with the request is carried onto the answer before it becomes the
            ' active card. SettleOrderId is then set after the conversion, on the converted info.
            answer.LastPosOrderId = card.LastPosOrderId
            _activeCard = answer
            Await CloudGiftCardInfoToLocalGiftCardInfo()
            ActiveGiftCardInfo.SettleOrderId = answer.LastPosOrderId
            GiftCardStatusVisible = True
            ' Only PrintStatus keeps the answer in _cloudServiceCardInfo and prints it.
            If functionType = CloudServiceTransactionType.PrintStatus Then
                _cloudServiceCardInfo = answer
                Await PrintGiftCardCloudStatus()
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        Finally
            ' The wait indicator is cleared on every path, including the early exit after an
            ' error.
            PleaseWaitVisible = False
        End Try
    End Function

End Class

End Namespace
