' Shows the outcome of a cloud gift card transaction on the settle screen, but only while that
' screen is visible. The response panel is filled with the transaction's status, masked card
' number, merchant, order, store, amount and balance. On approval it records the gift card use and
' the payment, tags the new transaction row with the gift transaction's RowGuid, and reloads the
' order. It then notifies other views and re-verifies the card. On decline it offers a retry and
' saves nothing.
Imports LormeTia
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Xamarin.Forms

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    '***********************************************************************************
    'GiftCard
    'handle the response from a gift card transaction
    'if an error occured we do not save the transaction in our DB
    Private Async Function GiftCardCloudServiceTransactionResponse(card As CloudClient.Card, giftTransaction As CloudClient.GiftCardTransaction, loyaltyTransaction As CloudClient.LoyaltyCardTransaction) As Task

        ' Any exception is logged. Fields set before the failure keep their values, the wait panel
        ' is hidden and the response panel is shown with the error message.
        Try

            ' When the settle screen is hidden nothing changes, not even the wait panel.
            If Ioc.Default.GetRequiredService(Of MainWindowViewModel)().SettleVisible = True Then

                Dim x As CloudClient.GiftCardTransaction = giftTransaction
                ' Keeps only the last four characters of the track data, so track data ending in
                ' 1234 gives XXXX1234.
                CardNumberText = "XXXX" & Strings.Right(x.Card.TrackData, 4).ToString
                TransactionResultHeaderText = If(x.IsSuccessful = True, "APPROVED", x.ErrorMessage)

                ResponseFooterText = String.Empty
                ResponseFieldText1 = "STATUS"
                ResponseFieldText2 = "CARD NUMBER"
                ResponseFieldText3 = "MERCHANT ID"
                ResponseFieldText4 = "ORDER NUMBER"
                ResponseFieldText5 = "STORE ID"
                ResponseFieldText6 = "AMOUNT"
                ResponseFieldText7 = "BALANCE"

                ResponseFieldValue1 = If(x.IsSuccessful = True, "APPROVED", x.ErrorMessage)
                ResponseFieldValue2 = CardNumberText
                ResponseFieldValue3 = x.MerchantId
                ' OrderId is read through Value, so an order without an id throws here and ends in
                ' the catch block.
                ResponseFieldValue4 = CurrentOrder.OrderId.Value.ToString
                ResponseFieldValue5 = x.StoreId
                ResponseFieldValue6 = FormatCurrency(x.Amount)
                ResponseFieldValue7 = FormatCurrency(x.Card.GiftCardAvailableBalance)

                If x.IsSuccessful = True Then    'Approved

                    GIFTePayTryAgainVisible = False
                    ResponseButtonsVisible = True
                    ResponseIconData = ResponseIconCheckMark
                    ' BalanceDue is read before the order is reloaded, so it is the balance before
                    ' this payment. A 30 payment against 50 due shows Partial APPROVAL with 20
                    ' formatted as currency DUE.
                    If (x.Amount < CurrentOrder.BalanceDue) Then 'show background and text color for partial payment
                        ResultsBackgroundColor = "Goldenrod"
                        ResultsForegroundColor = "Black"
                        TransactionResultHeaderText = "Partial APPROVAL " & FormatCurrency(CurrentOrder.BalanceDue - x.Amount) & " DUE"
                    Else 'show background and text color for full payment
                        ResultsBackgroundColor = "DarkGreen"
                        ResultsForegroundColor = "White"
                    End If
                    ' The amount is joined unformatted, unlike the currency fields above.
                    AmountTenderedCompleteText = "TRANSACTION AMOUNT " & x.Amount
                    ResponseVoidRowHeight = New GridLength(1, GridUnitType.Star)
                    ChangeDueCompleteText = TT_NOCHANGEDUE
                    ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString

                    PaymentDetailsRow4DetailsText = FormatCurrency(x.Card.GiftCardSalesTotal)
                    PaymentDetailsRow5DetailsText = FormatCurrency(x.Card.GiftCardAvailableBalance)


                    ' The gift card record is saved before the general transaction.
                    Await HttpClient.SaveGiftCardTransaction(CardNumberText, CurrentOrder.OrderId, CurrentOrder.CashierUserId, x.Amount)

                    'This is the code that actually updates theTransactions table
                    Dim t As TransactionStatus = Await HttpClient.SaveTransaction(
                    SelectedTransactionType.TransactionTypeId, x.Amount, x.Amount, 0, 0,
                    CurrentOrder, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance,
                    AutoSettleOrdersWithNoTransactions, 0, 0, 0)

                    ' The customer receipt is triggered only when the save reports the order as
                    ' settled.
                    If t.IsSettled Then
                        'Order MUST be settled before customer receipt triggered
                        MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
                    End If

                    Dim sql As String
                    ' Uses the TransactionId returned by SaveTransaction, so it must follow that
                    ' call. This links the payment row to the gift transaction through
                    ' ExtendedInfo.
                    sql = "Update Transactions Set ExtendedInfo = '" & x.RowGuid.ToString & "' Where TransactionId = " & t.TransactionId

                    Await Dataservice.SqlExecute(sql)

                    Await ReceiptCashDrawerThirdParty()

                    ' The order is reloaded so that CurrentOrder reflects the new balance. The
                    ' message then asks other listeners to refresh their order lists.
                    Await LoadOrder(CurrentOrder.OrderId, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)
                    WeakReferenceMessenger.Default.Send(New GetOrdersMessage)

                    FinishUpVisible = True


                    PoleDisplayOutput("GIFT CARD " & IDEnteredText, FormatCurrency(x.Amount), False)

                    ' Queries the card again with both flags false, refreshing the balance shown.
                    Await VerifyGiftCardCloudService(False, False)

                Else  'Decline

                    ' On a decline the try-again option replaces the response buttons, and nothing
                    ' is saved.
                    GIFTePayTryAgainVisible = True
                    ResponseButtonsVisible = False
                    ResponseIconData = ResponseIconError
                    ResultsBackgroundColor = "Red"
                    ResultsForegroundColor = "White"

                End If

                ' Both branches end by swapping the wait panel for the response panel.
                PleaseWaitVisible = False
                ResponseVisible = True
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any saves completed before the exception stay in place; only the header shows the
            ' error.
            TransactionResultHeaderText = ex.Message
            PleaseWaitVisible = False
            ResponseVisible = True
        End Try
    End Function


End Class
End Namespace
