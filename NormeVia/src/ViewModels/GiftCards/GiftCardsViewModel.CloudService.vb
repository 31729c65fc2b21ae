' Activates a gift card or adds value to it through the cloud client, using the AmountText and
' CardNumberText values held elsewhere in the view model. Each method checks that the amount is
' numeric and builds a GiftCard record stamped with the current user and an expiry. It saves that
' record with the amount to get an order id, then reloads the card's info by its track text. The
' order id is stored on OrderIdToPrint, ActiveGiftCardInfo and _activeCard, and the settle button
' is shown. Only activation then runs a cloud-service transaction and shows failures to the user.
Imports System.Threading.Tasks
Imports LormeTia
Imports CloudClient
Imports CloudClient.DatabaseRoutines
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel
    Inherits Base.BaseViewModel


    Private Enum NumberPadMode
        Amount
        Cardnumber
    End Enum


    Private Async Function ActivateGiftCardCloud() As Task
        Try

            ' Stops before any server call, so a blank or non-numeric amount creates no record,
            ' and the CDbl conversion below only sees text that IsNumeric accepted.
            If IsNumeric(AmountText) = False Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Activate Gift Card Error", .Message = "Enter the gift card amount and try again.", .MessageType = NotificationMessageType.ErrorMessage})

                Exit Function
            End If

            Dim NewGiftCard As New GiftCard
            With NewGiftCard
                .GiftCardID = 0
                .GiftCardTypeID = Enums.eGiftCardTypeID.GiftCardOnly
                .GiftCardStripe = CardNumberText
                .UserId = CurrentUser.UserId
                .Disable = False
                .TimeDateStamp = Now
                ' A never-expire setting still writes a date, 5000 days ahead (about 13.7 years);
                ' otherwise the configured day count is used, so 365 gives one year from now.
                .Expires = If(_giftCardsNeverExpire, DateAdd(DateInterval.Day, 5000, Now), DateAdd(DateInterval.Day, _giftCardValidDays, Now))
                .VoidBy = 0
                .PinNumber = 0
                .VoidReason = ""
            End With

            OrderIdToPrint = Await HttpClient.SaveNewGiftCardAndReturnOrderId(NewGiftCard, CDbl(AmountText))
            ' Runs only after the save has returned, so the lookup is made for the card just
            ' stored.
            ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
            ActiveGiftCardInfo.SettleOrderId = OrderIdToPrint
            SettleButtonVisible = True
            _activeCard.LastPosOrderId = OrderIdToPrint
            ' Runs last, once the order id is on both the active card and the card info.
            Await ProcessCloudService(CloudServiceTransactionType.ActivateGiftCard)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike add-value, a failure here is both logged and shown to the user with the
            ' exception text.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Activate Gift Card Error", .Message = "Error activating gift card: " & ex.Message, .MessageType = NotificationMessageType.ErrorMessage})
        End Try
    End Function

    ''' <summary>
    ''' Same numeric check and save-and-reload steps as activation; any other failure is only
    ''' logged.
    ''' </summary>
    Private Async Function AddValueGiftCardCloud() As Task
        Try

            If IsNumeric(AmountText) = False Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Add Value Gift Card Error", .Message = "Enter the gift card amount and try again.", .MessageType = NotificationMessageType.ErrorMessage})

                Exit Function
            End If

            Dim NewGiftCard As New GiftCard
            With NewGiftCard
                .GiftCardID = 0
                .GiftCardTypeID = Enums.eGiftCardTypeID.GiftCardOnly
                .GiftCardStripe = CardNumberText
                .UserId = CurrentUser.UserId
                .Disable = False
                .TimeDateStamp = Now
                .Expires = If(_giftCardsNeverExpire, DateAdd(DateInterval.Day, 5000, Now), DateAdd(DateInterval.Day, _giftCardValidDays, Now))
                .VoidBy = 0
                .PinNumber = 0
                .VoidReason = ""
            End With

            OrderIdToPrint = Await HttpClient.SaveNewGiftCardAndReturnOrderId(NewGiftCard, CDbl(AmountText))
            ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
            ActiveGiftCardInfo.SettleOrderId = OrderIdToPrint
            ' No cloud-service transaction follows the save here, unlike activation.
            _activeCard.LastPosOrderId = OrderIdToPrint
            SettleButtonVisible = True


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
