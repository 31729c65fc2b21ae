' Sets up and resets a gift card screen's view model, and sends gift card work to a server client.
' InitialSetup chooses which buttons and panels are visible from the configured gift card method,
' loads expiry settings and sets a default approved response. StartOver clears the card entry and
' returns to activation. The other methods save processor responses to the server log, load
' today's log, print a receipt and toggle a card's disabled flag. Every method catches and logs
' its own exceptions, so callers never see a failure.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports CloudClient
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog


Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Builds a server log entry from a processor response. The account number comes from
    ''' CardNumberText, not from the response, so it must already hold the card in use. CInt and
    ''' CDbl throw on text that is not numeric; the exception is then logged and nothing is saved.
    ''' </summary>
    Private Async Function SaveGiftEPayResponse(response As GIFTePayResponse) As Task

        Try

            Dim log = New GiftCardServerLog
            log.AcctNo = CardNumberText
            log.OperatorID = CInt(response.OperatorID)
            log.TranCode = response.TranCode
            log.RefNo = response.RefNo
            log.InvNo = CInt(response.InvoiceNo)
            log.SequenceNo = response.SequenceNo
            log.AuthCode = response.AuthCode
            log.Amount = CDbl(response.AmountPurchase)
            log.Balance = CDbl(response.AmountBalance)
            Await HttpClient.SaveGiftCardServerLog(log)

        Catch ex As Exception

            WriteErrorLog(ex, "SaveGiftEPayResponse")

        End Try

    End Function

    Public Async Function InitialSetup() As Task(Of Boolean)

        Try

            PleaseWaitHeaderText = TT_WAITINGFORSERVICE

            ' Only the WelsanexCloud method starts with a fresh Card in _activeCard.
            If PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud Then
                _activeCard = New Card
                PleaseWaitHeaderText = TT_WAITINGFORSERVICE
            End If

            EnableDisableGiftCardVisible = PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect
            ' Keyboard entry, the border, return, cash out and the log button are hidden for both
            ' GivexDirect and WelsanexCloud and shown for every other method.
            ContinueKeyboardEntryVisible = Not (PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect Or PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud)
            HideCardNumberBorderVisible = Not (PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect Or PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud)
            ' CInt throws if the setting cannot be converted, which skips the rest of the setup.
            _giftCardValidDays = CInt(Await GetNumericSetting("GiftCardValidDays"))
            _giftCardsNeverExpire = Await GetBooleanSetting("GiftCardsNeverExpire")

            ' Starts with the approved look (green background, check mark icon), so any other
            ' outcome must change these values itself.
            ResultsBackgroundColor = "DarkGreen"
            ResultsForegroundColor = "White"

            TransactionResultHeaderText = "APPROVED"
            ResponseIconData = ResponseIconCheckMark
            ResponseFooterText = UCase(DuplicateTransactionMessage)

            ' Each label and value is filled with its own property name as text.
            ResponseFieldText1 = "ResponseFieldText1"
            ResponseFieldValue1 = "ResponseFieldValue1"
            ResponseFieldText2 = "ResponseFieldText2"
            ResponseFieldValue2 = "ResponseFieldValue2"
            ResponseFieldText3 = "ResponseFieldText3"
            ResponseFieldValue3 = "ResponseFieldValue3"
            ResponseFieldText4 = "ResponseFieldText4"
            ResponseFieldValue4 = "ResponseFieldValue4"
            ResponseFieldText5 = "ResponseFieldText5"
            ResponseFieldValue5 = "ResponseFieldValue5"
            ResponseFieldText6 = "ResponseFieldText6"
            ResponseFieldValue6 = "ResponseFieldValue6"
            ResponseFieldText7 = "ResponseFieldText7"
            ResponseFieldValue7 = "ResponseFieldValue7"

            ' All overlays are hidden except the response buttons, so the screen opens on plain
            ' card entry.
            PleaseWaitVisible = False

            ResponseVisible = False
            ResponseFooterVisible = False
            OverrideDuplicateVisible = False
            ResponseButtonsVisible = True
            InputMethodArrowVisible = False
            ErrorVisible = False

            GiftCardReturnVisible = Not (PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect Or PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud)
            GiftCardCashOutVisible = Not (PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect Or PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud)
            GiftCardLogButtonVisible = Not (PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.GivexDirect Or PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud)
            ' Deactivate is offered for every method except Local, and the transactions button
            ' only for WelsanexCloud.
            GiftCardDeactivateVisible = PosExtensions._giftCards.GiftCardMethod <> PosExtensions.eGiftCardMethod.Local
            GiftCardTransactionsButtonVisible = PosExtensions._giftCards.GiftCardMethod = PosExtensions.eGiftCardMethod.WelsanexCloud

            GiftCardReturnEnabled = True

        Catch ex As Exception

            WriteErrorLog(ex, "InitialSetup")

        End Try

    End Function

    Public Async Function StartOver() As Task

        Try

            ' The order id and card number are cleared before the activate action runs, so that
            ' action does not see the previous card.
            OrderIdToPrint = 0
            CardNumberText = ""
            Await MainButtonClicked("giftcardactivate")
            ' The card info is replaced after MainButtonClicked, so any card that call set up is
            ' discarded.
            ActiveGiftCardInfo = New GiftCard
            ' Icon path data for the disable button on the blank card.
            ActiveGiftCardInfo.DisableButtonIconPath = "F1 M 50.672,20.5864L 55.4219,25.3364L 55.422,38.0031L 42.7553,38.0031L 38.0053,33.2531L 46.8578,33.2522C 44.6831,30.8224 41.5227,29.2932 38.0052,29.2932C 31.4459,29.2932 26.1285,34.6106 26.1285,41.1699C 26.1285,44.4495 27.4579,47.4187 29.6071,49.5679L 25.6881,53.4869C 22.5359,50.3347 20.5862,45.9799 20.5862,41.1698C 20.5862,31.5494 28.385,23.7507 38.0053,23.7507C 42.9966,23.7507 47.4975,25.8499 50.6734,29.2137L 50.672,20.5864 Z "
            ' The visibility flags are reset only after the new blank card is in place.
            ResetVisibilityFields()
            ErrorText = ""

        Catch ex As Exception

            WriteErrorLog(ex, "StartOver")

        End Try

    End Function

#Region "Commands"

    Public Async Function PrintCustomerReceiptClicked(orderId As Integer) As Task

        Try

            ' The order id is saved so the view model still knows which order was printed, even if
            ' printing fails.
            OrderIdToPrint = orderId
            Await PrintCustomerReceipt(orderId, False, False, False, False, False, "", True)

        Catch ex As Exception

            WriteErrorLog(ex, "PrintCustomerReceiptClicked")

        End Try

    End Function

#End Region

    Private Async Function GetGiftCardServerLog() As Task

        Try

            Dim dto = New GetGiftCardsServerLogDTO
            Dim logs As IEnumerable(Of GiftCardServerLog)

            With dto
                ' Dates are passed as text in the current culture's format. Start and finish are
                ' both now, and IsCurrentBusinessDay is set, so the range comes from
                ' BusinessDayStartTime.
                .BusinessDayStartTime = BusinessDayStartTime.ToString
                .FinishDate = DateAndTime.Now.ToString
                .IsCurrentBusinessDay = True
                .ShowVoids = True
                .StartDate = DateAndTime.Now.ToString
                .TransactionType = "-"
            End With

            logs = Await HttpClient.GetGiftCardsServerLog(dto)
            ' A new collection is assigned rather than the old one being changed. If the call
            ' throws, or returns Nothing (which the ObservableCollection constructor rejects), the
            ' previous list stays.
            GiftCardServerLog = New ObservableCollection(Of GiftCardServerLog)(logs)

        Catch ex As Exception

            WriteErrorLog(ex, "GetGiftCardServerLog")

        End Try

    End Function

    Private Async Function EnableDisableCard() As Task

        Try

            ' The stripe is read once, so the toggle and the reload below use the same card even
            ' if ActiveGiftCardInfo is replaced between them.
            Dim cardStripe As String = ActiveGiftCardInfo.GiftCardStripe
            ' A null Disable value is sent as False.
            Await HttpClient.EnableDisableGiftCard(cardStripe, ActiveGiftCardInfo.Disable.GetValueOrDefault())
            ' The card is reloaded from the server so the screen shows the stored state, not the
            ' requested one. If the toggle throws, this reload is skipped.
            ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(cardStripe, _giftCardsNeverExpire)

        Catch ex As Exception

            WriteErrorLog(ex, "EnableDisableCard")

        End Try

    End Function

End Class
End Namespace
