' Settles a gift card payment on the current order. It fills the completion texts, records the
' card use, then saves a payment linked to that record and triggers a customer receipt if the
' order is now settled. It then reloads the order, asks listeners to refresh their orders, shows
' the finish-up area and echoes the card and amount to the pole display. Any exception is logged
' and not rethrown.
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Utilities.MiscUtilities

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "GiftCard Transaction"

    Private Async Function GiftCardTransactionProcessLocal() As Task


        ' A failure at any step, including an amount that will not parse, skips every later step.
        Try
            Dim paidamount As Double
            Dim giftCardTransactionId As Integer

            ' These texts are set before anything is saved, so they already hold values if a later
            ' step fails.
            AmountTenderedCompleteText = TT_TRANSACTIONAMOUNT & " " & _AmountTenderedText
            ChangeDueCompleteText = TT_NOCHANGEDUE
            ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString

            'Decoded the amount just incase there are taxes applied to gift card. 
            paidamount = Double.Parse(_AmountTenderedText, System.Globalization.NumberStyles.Currency)

            'Re-save the gift card into the transaction table for the payment. 
            giftCardTransactionId = Await HttpClient.SaveGiftCardTransaction(IDEnteredText, CurrentOrder.OrderId.Value, CurrentOrder.CashierUserId.Value, paidamount)


            Await VerifyGiftCardLocal()

            ' Passes giftCardTransactionId from the card save above, which links this payment to that card use,
            ' so the card save must come first.
            Dim SavedTransactionObject = Await HttpClient.SaveTransaction(SelectedTransactionType.TransactionTypeId,
                                                              paidamount,
                                                              paidamount, giftCardTransactionId,
                                                              0.0,
                                                              CurrentOrder, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0.0, 0.0)

            ' The receipt is triggered only when the saved transaction reports the order settled.
            If SavedTransactionObject.IsSettled Then
                ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.Value)
            End If
            Await ReceiptCashDrawerThirdParty()
            ' The reload reads its ids and flags from CurrentOrder as it stands after the payment
            ' save.
            Await LoadOrder(CurrentOrder.OrderId.Value, CurrentOrder.CashierUserId.Value, CurrentOrder.CashDrawerId.Value, CurrentOrder.QuickServe.Value, 0, False, CurrentOrder.StayOnOrderEntryScreen.Value)

            WeakReferenceMessenger.Default.Send(New GetOrdersMessage())

            FinishUpVisible = True

            ' The amount shown is the parsed paidamount, formatted as currency.
            PoleDisplayOutput(TT_GIFTCARD.ToString & " " & IDEnteredText.ToString, FormatCurrency(paidamount), False)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function

#End Region



End Class
End Namespace
