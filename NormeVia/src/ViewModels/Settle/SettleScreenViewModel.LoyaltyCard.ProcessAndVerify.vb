' Records a loyalty-card tender against the current order and checks a card, using the cloud
' rewards service when RewardsEnabled is set and the local path otherwise.
' LoyaltyCardTransactionProcess records the card activity, calls VerifyLoyaltyCard, saves the
' payment, then handles the receipt, cash drawer, order reload and order-list refresh. The methods
' share IDEnteredText, _AmountTenderedText, CurrentOrder and RewardsEnabled. Exceptions are logged
' and not rethrown.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Core
Imports CloudClient
Imports CloudClient.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Xamarin.Forms
Imports _Translations = PosExtensions._translations
Imports MiscUtilities = PosExtensions.Utilities.MiscUtilities
Imports System.Globalization

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region " Loyalty Card Support "

    ''' <summary>
    ''' The steps run strictly in sequence, so an exception at any point, such as an unparseable
    ''' amount, is logged and every later step is skipped.
    ''' </summary>
    Private Async Function LoyaltyCardTransactionProcess() As Task

        Try
            ' reset to unformatted label value for text based on the key
            AmountTenderedCompleteText = TT_TRANSACTIONAMOUNT & " " & _AmountTenderedText
            ChangeDueCompleteText = TT_NOCHANGEDUE
            ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString
            Dim tranAmount As Double = 0.0
            ' Parsing uses the current culture with currency symbols allowed, so in en-US "$12.50"
            ' yields 12.5; a failed parse reaches the Catch before any transaction is recorded.
            tranAmount = Double.Parse(_AmountTenderedText, NumberStyles.Currency)

            ' RewardsEnabled picks the path. Cloud mode fills a LoyaltyCardTransaction and calls
            ' the cloud verification. Otherwise the card activity is saved through HttpClient.
            If RewardsEnabled = True Then

                Dim transaction As New CloudClient.LoyaltyCardTransaction

                With transaction
                    .MerchantId = Dataservice.CloudServiceSettings.MerchantId
                    .StoreId = Dataservice.CloudServiceSettings.StoreId
                    .PosStationId = Utilities.MiscUtilities.GetPosStationId()
                    .TrackData = Trim(IDEnteredText)
                    ' Joins the first and last name of the user whose UserId matches the order's
                    ' cashier, uses fixed fallback text when none matches, and keeps at most 50
                    ' characters.
                    .Cashier = Left((From U In Dataservice.Users Where U.UserId = CurrentOrder.CashierUserId Select U.FirstName & " " & U.LastName).DefaultIfEmpty("server name error").FirstOrDefault(), 50)
                    .TransactionType = LoyaltyCardTransactionType.Purchase
                    .Amount = tranAmount
                    ' An order without an id contributes 0 here.
                    .OrderId = CurrentOrder.OrderId.GetValueOrDefault()
                    .OrderTotal = CurrentOrder.Total
                End With

                Await VerifyGiftCardCloudService(True, True)

            Else

                Await HttpClient.SaveLoyaltyCardTransaction(IDEnteredText, CurrentOrder.OrderId.GetValueOrDefault(), CurrentOrder.CashierUserId, tranAmount, Utilities.MiscUtilities.GetPosStationId())

            End If

            ' Verification runs before the payment is saved, and its Boolean result is not used by
            ' this method.
            Await VerifyLoyaltyCard()

            ' The tendered amount is parsed again from the same text, so both amounts are equal
            ' and no change is involved.
            Dim status = Await HttpClient.SaveTransaction(SelectedTransactionType.TransactionTypeId,
                                                           tranAmount,
                                                           Double.Parse(_AmountTenderedText, NumberStyles.Currency),
                                                           0,
                                                           0.0, CurrentOrder,
                                                           CurrentUser.CashDrawerAssignment,
                                                           AutoSettleFractionalBalance,
                                                           AutoSettleOrdersWithNoTransactions,
                                                           0, 0.0, 0.0)

            ' The customer receipt is triggered only when the saved transaction reports the order
            ' as settled.
            If status.IsSettled Then
                MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
            End If

            Await ReceiptCashDrawerThirdParty()
            ' Reloading the order updates the screen with the new payment. The message that
            ' follows asks any subscribers to refresh their order lists.
            Await LoadOrder(CurrentOrder.OrderId, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, Nothing, False, CurrentOrder.StayOnOrderEntryScreen)

            WeakReferenceMessenger.Default.Send(Of GetOrdersMessage)(New GetOrdersMessage())
            FinishUpVisible = True

            ' EXTERNAL DISPLAY OUTPUT REQUEST
            PoleDisplayOutput(TT_LOYALTYCARD & " " & IDEnteredText.ToString, FormatCurrency(tranAmount), False)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function

    ''' <summary>
    ''' Returns True only when the chosen cloud or local check succeeds. Any exception yields False.
    ''' </summary>
    Public Async Function VerifyLoyaltyCard() As Task(Of Boolean)

        Try

            If RewardsEnabled Then
                ' The trimmed ID and merchant id are checked first. A failing check returns False
                ' without calling the cloud verification.
                If LoyaltyCardIsValid(Trim(IDEnteredText), Dataservice.CloudServiceClient._cloudSettings.MerchantId) Then
                    Return Await VerifyLoyaltyCardCloud()
                Else
                    Return False
                End If
            Else
                Return Await VerifyLoyaltyCardLocal(False)
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Errors are reported as False, so callers cannot tell them apart from an invalid
            ' card.
            Return False
        End Try

    End Function

    Private Async Function VerifyLoyaltyCardCloud() As Task(Of Boolean)
        Try
            Dim giftCardExpiry As Date
            Dim retMsg As String = String.Empty
            Dim badMsg As String = String.Empty
            Dim inactiveMsg As String = String.Empty
            Dim expiredMsg As String = String.Empty
            Dim accountActivityMsg As String = String.Empty
            Dim currentDate As Date = Now
            Dim expirationMsg As String = String.Empty
            Dim balanceInfoMsg As String = String.Empty

            ' LoyaltyCardInfo is reset before any check, so data from a previous card is gone even
            ' when this call returns early.
            LoyaltyCardInfo = New LoyaltyCard()
            ' An empty or whitespace-only ID returns False before any display state changes.
            If Len(Trim(IDEnteredText)) < 1 Then
                retMsg = (Await _Translations.TranStr(eScreenID.NO_SCREEN,
                                                              "INVALID CARD ID"))
                Return False
            End If

            PaymentDetailsBackground = (Dataservice.AppTheme.AppThemeDark.ToString)
            AccountSummaryVisible = True

            Dim descString As String
            descString = Await _Translations.TranStr(eScreenID.NO_SCREEN,
                                                              "LOYALTY CARD STATUS")
            With New Card
                .TrackData = Trim(IDEnteredText)
            End With

            ' Fills a loyalty card with the trimmed track data and the current user's name capped
            ' at 50 characters. The same name is used for both cashier fields.
            With New Card
                .IsLoyalty = True
                .TrackData = Trim(IDEnteredText)
                .CashierName = Left(CurrentUser.FullNameFirstLast, 50)
                .PosUserName = .CashierName
                .CustomerName = String.Empty
                .CustomerId = 0
                .PosStationId = Utilities.MiscUtilities.GetPosStationId()
                .CustomerName = String.Empty


                ' With no expiry, the date is set 5000 days ahead, about 13.7 years. Otherwise the
                ' GiftCardValidDays setting is added as days, so 365 gives one year from now.
                If _giftCardsNeverExpire Then
                    giftCardExpiry = DateAdd(DateInterval.Day, 5000, Now)
                Else
                    giftCardExpiry = DateAdd(DateInterval.Day, Await GetNumericSetting("GiftCardValidDays"), Now)
                End If

                .Expires = giftCardExpiry
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

#End Region

End Class
End Namespace
