' Routes gift card activation, transaction voiding and status printing to the configured gift card
' method: cloud, GIFTePay or local. The local activation path saves a new card through HttpClient,
' then reloads the card by its track so ActiveGiftCardInfo holds the stored record and the
' returned order id for settling. A local void looks up the chosen transaction, voids it, reloads
' the card and refreshes the status. The cloud void path only stores the id and opens a reason
' keyboard. Each method logs exceptions and does not rethrow them, so callers never see a failure.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.Models
Imports NormeVia.Parameters
Imports NormeVia.ViewModels.Base
Imports CloudClient.DatabaseRoutines
Imports HttpClientAPI
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Syncfusion.SfPopupLayout.XForms
Imports WelvaNix.MobileEntities

Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel

    Inherits BaseViewModel


    Private Async Function ActivateGiftCard(isSwiped As Boolean) As Task
        Try
            ' A method that matches no case does nothing.
            Select Case _giftCards.GiftCardMethod
                Case eGiftCardMethod.eCloud
                    '   Log this transaction with Cloud Server
                    Await ProcessCloudService(CloudServiceTransactionType.ActivateGiftCard)
                Case eGiftCardMethod.GIFTePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.Activate, Nothing)
                Case eGiftCardMethod.eLocal
                    Await ActivateGiftCardLocal()
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ActivateGiftCard), GetCurrentFile, GetLineNumber)
        End Try
    End Function

    Private Async Function ActivateGiftCardLocal() As Task
        Try
            ' The card is built from the current screen and user. Expires counts
            ' _giftCardValidDays forward from now; for example, 365 gives a date one year ahead.
            Dim _giftCard As New GiftCard With {
                    .GiftCardID = Nothing,
                    .GiftCardTypeID = 3,
                    .GiftCardStripe = CardNumberText,
                    .UserId = CurrentUser.UserId,
                    .Disable = False,
                    .TimeDateStamp = Now(),
                    .Expires = DateAdd(DateInterval.Day, Me._giftCardValidDays, Now()),
                    .VoidBy = 0,
                    .PinNumber = 0,
                    .VoidReason = ""
                    }

            ' CDbl(AmountText) throws on non-numeric text before anything is saved, and the Catch
            ' logs it. The returned order id is kept for printing and settling.
            OrderIdToPrint = Await HttpClient.SaveNewGiftCardAndReturnOrderId(_giftCard, CDbl(AmountText))
            ' Reloading by CardNumberText relies on that text still holding the stripe that was
            ' just saved.
            ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)

            '   Set and allow to save the transaction
            ActiveGiftCardInfo.SettleOrderId = OrderIdToPrint
            ' The settle order id must be set on the reloaded info before settling is allowed.
            SettleButtonVisible = True

            If _giftCards.GiftCardMethod = eGiftCardMethod.eLocal Then
                GiftCardStatusVisible = True
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ActivateGiftCardLocal), GetCurrentFile, GetLineNumber)
        End Try

    End Function

    Private Async Function VoidTransactionLocal(transactionId As Integer) As Task
        Try
            ' If no transaction has this id, x is Nothing and the next line throws, so the Catch
            ' logs it and nothing is voided.
            Dim x = (From t In ActiveGiftCardInfo.GiftCardTransactions Where t.TransactionId = transactionId).FirstOrDefault()
            ' A sale restores its SaleAmount and an add-value restores its AddValueAmount. For
            ' example, a sale of 25 gives 25, while a sale of 0 with an add-value of 50 gives 50.
            Dim amount = If(x.SaleAmount > 0, CDbl(x.SaleAmount), CDbl(x.AddValueAmount))


            '   The following filters the transaction. If successful, should simply cause the transaction to be voided
            '   and restore the sold amount.
            Await HttpClient.VoidGiftCardTransaction(transactionId, CInt(x.OrderId), amount, VatTax, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions)

            '   Reload from database
            ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
            ' The status is refreshed only after the reload, so it shows the voided state.
            Await StatusGiftCard(True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(VoidTransactionLocal), GetCurrentFile, GetLineNumber)
        End Try
    End Function

    Private Async Function PrintStatus() As Task
        Try

            Select Case _giftCards.GiftCardMethod

                Case eGiftCardMethod.eLocal
                    Await PrintGiftCard(ActiveGiftCardInfo.GiftCardStripe)

                Case eGiftCardMethod.eCloud
                    ' The screen mode is switched before the cloud request is made.
                    ScreenMode = eGiftCardScreenMode.SingleColumnOnly
                    Await ProcessCloudService(CloudServiceTransactionType.PrintStatus)
                Case eGiftCardMethod.GIFTePay
                    ' Non-numeric response fields fall back to zero; for example, "12.50" becomes
                    ' 12.5 and a blank field becomes 0.
                    Dim amount As Double = If(IsNumeric(ResponseFieldValue6), CDbl(ResponseFieldValue6), 0D)

                    Dim balance As Double = If(IsNumeric(ResponseFieldValue7), CDbl(ResponseFieldValue7), 0D)
                    Await HttpClient.PrintGIFTePayBalance(balance, amount, CardNumberText, ResponseFieldValue3, ResponseFieldValue5, GiftEPayTranCode)

            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(PrintStatus), GetCurrentFile, GetLineNumber)
        End Try

    End Function
    Private Async Function StatusReport() As Task
        Try

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(StatusReport), GetCurrentFile, GetLineNumber)
        End Try
    End Function

    Private Async Function VoidTransactionConfirm(transactionId As Integer) As Task
        Try
            Select Case _giftCards.GiftCardMethod
                Case eGiftCardMethod.eCloud
                    ' On the cloud path no void call is made here. The id is stored and passed to
                    ' the reason keyboard instead.
                    SelectedTransactionId = transactionId
                    ShowKeyboard(eOnScreenKeyboardType.GiftCardVoidTransactionReason, "ENTER THE VOID REASON", 200, "", "", transactionId, False)

                Case eGiftCardMethod.eLocal
                    ' The local path voids at once, without asking for a reason.
                    Await VoidTransactionLocal(transactionId)

            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(VoidTransactionConfirm), GetCurrentFile, GetLineNumber)
        End Try

    End Function

End Class
End Namespace
