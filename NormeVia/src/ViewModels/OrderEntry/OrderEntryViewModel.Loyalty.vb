' Drives the loyalty and gift card number pad on the order entry screen. Each pressed button id
' either appends a digit, clears the entry, removes the card, looks up or registers a card through
' the HTTP client, or activates a card through the cloud service. When a card is found, its id
' goes on the current order's LoyaltyCard, SetLoyaltyCard is awaited, and the pad is hidden.
' Totals are recomputed with GetTotals after removal, lookup and registration. Exceptions are
' logged and not rethrown.
Option Infer On

Imports LormeTia
Imports NormeVia.ViewModels.Payments.CreditCard
Imports CloudClient
Imports PosExtensions
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports SettingsHelpersStandard
Imports Syncfusion.XForms.PopupLayout
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Ids 88, 99, 100, 101, 102 and 103 are commands, and any other id is appended as a digit.
    ''' Both flags are cleared first so only the outcome of this press is shown.
    ''' </summary>
    Public Async Function LoyaltyCardNumberPadButtonClicked(ByVal buttonId As Integer) As Task
        Try
            LoyaltyCardErrorVisible = False
            LoyaltyCardNotFoundVisible = False
            Select Case buttonId
                Case 88
                    ' Removes any card from the order by dropping the gift card and replacing
                    ' LoyaltyCard with a new empty instance before the totals are recomputed.
                    CurrentOrderInfo.GiftCard = Nothing
                    CurrentOrderInfo.LoyaltyCard = New LoyaltyCard
                    Await SetLoyaltyCard()
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    LoyaltyCardVisible = False

                Case 99
                    LoyaltyCardText = String.Empty
                    OnPropertyChanged("LoyaltyCardText")
                Case 100
                    ' Without rewards, the entry is looked up as a gift card. A null reply or a
                    ' GiftCardID of zero or less shows not found, and a non-numeric entry sets the
                    ' error flag without making a request.
                    If Not RewardsEnabled Then
                        If IsNumeric(LoyaltyCardText) Then
                            Dim giftCard = Await HttpClient.GetGiftCard(Trim(LoyaltyCardText))

                            If giftCard IsNot Nothing Then
                                If giftCard.GiftCardID > 0 Then
                                    CurrentOrderInfo.LoyaltyCard.LoyaltyCardId = giftCard.GiftCardID
                                    Await SetLoyaltyCard()
                                    LoyaltyCardVisible = False
                                Else
                                    LoyaltyCardNotFoundVisible = True
                                End If
                            Else
                                LoyaltyCardNotFoundVisible = True
                            End If


                        Else
                            LoyaltyCardErrorVisible = True
                        End If

                    Else
                        ' The setting is read before the numeric check, so it is fetched even when
                        ' the entry is then rejected.
                        Dim validDays = Await GetNumericSetting("GiftCardValidDays")
                        If IsNumeric(LoyaltyCardText) Then
                            Dim customerName = "-"
                            ' The name comes from the linked customer's trimmed full name when a
                            ' customer id is set, otherwise from the order's typed name, otherwise
                            ' "-". It is cut to 50 characters.
                            If CurrentOrderInfo.CustomerDetailsId > 0 AndAlso Len(Trim(CurrentOrderInfo.Customer.FullNameText)) > 0 Then
                                customerName = Left(Trim(CurrentOrderInfo.Customer.FullNameText), 50)
                            ElseIf Len(CurrentOrderInfo.CustomerName) > 0 Then
                                customerName = Left(CurrentOrderInfo.CustomerName, 50)
                            End If


                            Dim card As New Card
                            card.IsLoyalty = True
                            card.TrackData = LoyaltyCardText
                            card.CashierName = Left(CurrentUser.FullNameFirstLast, 50)
                            card.PosUserName = card.CashierName
                            card.CustomerName = customerName
                            card.CustomerId = 0
                            card.PosStationId = MiscUtilities.GetPosStationId()
                            card.CustomerName = Left(customerName, 50)
                            ' With giftCardsNeverExpire the expiry is 5000 days ahead. Otherwise
                            ' it is validDays ahead, so a setting of 30 gives a date 30 days from
                            ' now.
                            card.Expires = If(giftCardsNeverExpire = True, DateAdd(DateInterval.Day, 5000, Now), DateAdd(DateInterval.Day, validDays, Now))
                            ' The card is passed on only when LoyaltyCardIsValid accepts the typed
                            ' text for this merchant id. Otherwise the error flag is raised.
                            If LoyaltyCardIsValid(LoyaltyCardText, Dataservice.CloudServiceClient._cloudSettings.MerchantId) Then
                                Await VerifyLoyaltyCard(card)
                            Else
                                LoyaltyCardErrorVisible = True
                            End If


                        Else
                            LoyaltyCardErrorVisible = True
                        End If
                    End If
                    ' Runs after every rewards or gift card outcome, including failed lookups.
                    GetTotals(CurrentOrderInfo, GuestCheckList)

                Case 101

                    ' Registers the typed number for the current user and the order's customer. A
                    ' returned id above zero means the card was saved and is attached, and the pad
                    ' closes either way.
                    Dim giftCardId = Await HttpClient.SaveNewLoyaltyCard(Trim(LoyaltyCardText), CurrentUser.UserId, CurrentOrderInfo.Customer.CustomerId)

                    If giftCardId > 0 Then
                        CurrentOrderInfo.LoyaltyCard.LoyaltyCardId = giftCardId
                        Await SetLoyaltyCard()
                    End If

                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    LoyaltyCardVisible = False
                Case 102
                    LoyaltyCardText = String.Empty
                    LoyaltyCardNotFoundVisible = False
                    LoyaltyCardErrorVisible = False
                Case 103

                    ' Activation passes the cashier's name in last-first order as the POS user
                    ' name.
                    Await ActivateLoyaltyCard(LoyaltyCardText, Dataservice.CloudServiceClient._cloudSettings.MerchantId, Dataservice.CloudServiceClient._cloudSettings.StoreId, CurrentUser.FullNameLastFirst, MiscUtilities.GetPosStationId())

                Case Else
                    LoyaltyCardText = LoyaltyCardText & buttonId.ToString
                    ' The digit is appended through the property, then one leading zero is
                    ' stripped from the backing field. For example, pressing 0 on an empty entry
                    ' gives "0", which becomes "", so a zero can never start the number. The
                    ' change is raised by hand because the backing field was written directly.
                    If Left(_LoyaltyCardText, 1) = "0" Then
                        _LoyaltyCardText = Right(_LoyaltyCardText, _LoyaltyCardText.Length - 1)
                    End If
                    OnPropertyChanged("LoyaltyCardText")
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds the query by escaping each value and turning Nothing into an empty string, so no
    ''' value can break the query. The track data is the value of the trackData parameter that
    ''' begins the request path.
    ''' </summary>
    Private Async Function ActivateLoyaltyCard(trackData As String, merchantId As String, storeId As String, posUserName As String, posStationId As String) As Task

        Try
            Dim query As String
            query = Uri.EscapeDataString(If(trackData, String.Empty)) &
                                    "&merchantId=" & Uri.EscapeDataString(If(merchantId, String.Empty)) &
                                    "&storeid=" & Uri.EscapeDataString(If(storeId, String.Empty)) &
                                    "&posUserName=" & Uri.EscapeDataString(If(posUserName, String.Empty)) &
                                    "&posStationId=" & Uri.EscapeDataString(If(posStationId, String.Empty))

            Dim loyaltyResult = Await Dataservice.CloudServiceClient.GetRequest("/api/loyaltycardactivate?trackData=" & query)

            Dim result As String

            result = loyaltyResult
            ' The reply is lowercased and its double quotes are removed, so a JSON string such as
            ' "OK" compares equal to ok.
            Dim resultString = result.ToLower.Replace(Chr(34), String.Empty)

            If resultString = "ok" Then
                ' On success the card gets the track data, zeroed accrued, redeemed and remaining
                ' amounts stored as "0", and today's short date as its issue date. Then the pad is
                ' hidden and totals are recomputed.
                With CurrentOrderInfo.LoyaltyCard
                    .TrackData = trackData
                    .Accrued = CStr(0)
                    .Redeemed = CStr(0)
                    .Remaining = CStr(0)
                    .DateIssuedText = FormatDateTime(Now, DateFormat.ShortDate)
                    LoyaltyCardForeground = "Red"
                    LoyaltyCardVisible = False
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                End With
                CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "Loyalty Card #" & trackData & " Loaded", .MessageType = NotificationMessageType.Information, .Title = "Loyalty Card Status"})

            ElseIf resultString = "notfound" Then
                ' A notfound reply sends a warning, and any other reply sends an error that
                ' includes the raw response text.
                CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "Loyalty Card Not Found " & trackData & " not found. Click to activate the card", .MessageType = NotificationMessageType.Warning, .Title = "Card Activation Required"})
            Else
                CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "Loyalty Card Error" & trackData & " " & result, .MessageType = NotificationMessageType.Error, .Title = "Loyalty Card Error"})
            End If


        Catch ex As Exception
            ' Failures are only logged, so the awaiting caller continues as if activation ended
            ' normally.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function VerifyLoyaltyCard(card As Card) As Task

        Try

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
