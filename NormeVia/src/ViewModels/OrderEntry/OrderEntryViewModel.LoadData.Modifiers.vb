' Loads lookup data from the HTTP client into the view model's lists (modifier levels, modifiers
' and menu item counters) and refreshes the current order's loyalty card. Each loader catches any
' exception and writes it to the error log without rethrowing. Only the modifier level loader
' resets its list to empty on failure. Counter names are copied from RegularMenuItems, so that
' list must be loaded before GetMenuItemCounters runs. SetLoyaltyCard verifies the card, fetches
' its status or zeroes its totals, and sets the card colour to match.
Imports PosExtensions.Utilities
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModelHelpers
Imports Microsoft.AppCenter.Analytics
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

        Public Async Function GetModifierLevels() As Task
            Try
                Dim myList = Await HttpClient.GetModifierLevels()
                modifierLevels = New List(Of OptionalLevel)(myList)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "GetModifierLevels")
                ' An empty list here means later lookups see no levels rather than an unset list.
                modifierLevels = New List(Of OptionalLevel)
            End Try
        End Function

        Public Async Function GetModifiers() As Task
            Try
                Dim myList = Await HttpClient.GetModifiers()
                ' The server data is copied and edited first, and modifiers is assigned only after
                ' the loop, so a failure midway leaves the earlier list in place.
                Dim out As New List(Of _Optional)(myList)

                For Each modifier In out
                    ' The Original fields keep the server colours, or White text on DarkSlateGray
                    ' when a value is not a colour. The shown colours always end as White on
                    ' Black. For example, foreground "Red" with background "xyz" stores Red and
                    ' DarkSlateGray, and shows White on Black.
                    modifier.OriginaldnButtonBackground = modifier.dnButtonBackground
                    modifier.OriginaldnButtonForeground = modifier.dnButtonForeground
                    modifier.ItemName = modifier.OptionalName

                    If Not MiscUtilities.IsColor(modifier.dnButtonForeground) Then
                        modifier.dnButtonForeground = "White"
                        modifier.OriginaldnButtonForeground = modifier.dnButtonForeground
                    End If

                    If Not MiscUtilities.IsColor(modifier.dnButtonBackground) Then
                        modifier.dnButtonBackground = "DarkSlateGray"
                        modifier.OriginaldnButtonBackground = modifier.dnButtonBackground
                    End If
                    modifier.dnButtonForeground = "White"
                    modifier.dnButtonBackground = "Black"
                Next
                modifiers = New List(Of _Optional)(out)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "GetModifiers")
            End Try
        End Function

        Public Async Function GetMenuItemCounters() As Task
            Try
                Dim myList = Await HttpClient.GetMenuItemCounters()
                MenuItemCounters = New List(Of MenuItemCounter)(myList)

                For Each m As MenuItemCounter In MenuItemCounters
                    ' The regular item the counter counts supplies the name. Nothing is
                    ' assigned when none matches.
                    m.ItemName = (RegularMenuItems.Where(Function(x) x.RegularItemId = m.ItemId).Select(Function(x) x.ItemName)).FirstOrDefault
                Next

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "GetMenuItemCounters")
            End Try
        End Function

        Private Async Function SetLoyaltyCard() As Task
            Try
                ' The setting is read before anything else, so a failure here skips all loyalty
                ' handling below.
                Dim i As Integer = CInt(Await GetNumericSetting("GiftCardValidDays"))

                ' A card counts as present when it has a positive id or any track data. Or
                ' evaluates both sides.
                If CurrentOrderInfo.LoyaltyCard.LoyaltyCardId > 0 Or Len(CurrentOrderInfo.LoyaltyCard.TrackData) > 0 Then
                    If RewardsEnabled Then 'New Gift Card Code
                        Dim newCard As New CloudClient.Card
                        newCard.IsLoyalty = True
                        newCard.TrackData = CurrentOrderInfo.LoyaltyCard.TrackData
                        ' Left keeps at most the first 50 characters of the cashier name.
                        newCard.CashierName = Left(CurrentUser.FullNameFirstLast, 50)
                        newCard.CustomerName = CurrentOrderInfo.CustomerNameText
                        ' Never-expiring cards get 5000 days. Otherwise the configured count is
                        ' used, so a setting of 30 expires 30 days from now.
                        newCard.Expires = If(giftCardsNeverExpire, DateAdd(DateInterval.Day, 5000, Now), DateAdd(DateInterval.Day, i, Now))

                        Await VerifyLoyaltyCard(newCard)
                    Else
                        With CurrentOrderInfo
                            ' Without rewards, the whole card object is replaced by the server's
                            ' status for this id.
                            .LoyaltyCard = Await HttpClient.LoyaltyCardStatus(LoyaltyCardMethod, LoyaltyCardAmountBonus, CurrentOrderInfo.LoyaltyCard.LoyaltyCardId, VatTax)
                        End With
                    End If
                    LoyaltyCardForeground = "Red"
                Else
                    'Clear Loyalty Info
                    With CurrentOrderInfo.LoyaltyCard
                        ' With no card, the totals are zeroed and the issue date is reset, and the
                        ' colour returns from Red to White.
                        .DateIssued = Now
                        .LoyaltyCardId = 0
                        .MoneyAccrued = 0
                        .MoneyRedeemed = 0
                        .OrdersTotal = 0
                        .PointsAccrued = 0
                        .PointsRedeemed = 0
                        .Redeemed = 0
                        .Remaining = 0
                    End With
                    LoyaltyCardForeground = "White"
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "SetLoyaltyCard")
            End Try
        End Function

    End Class
End Namespace
