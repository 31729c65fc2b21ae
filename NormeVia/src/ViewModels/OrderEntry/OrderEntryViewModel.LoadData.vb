' Builds the cached lists that the order-entry screen reads and supplies small helpers for menu
' and payment state. The list builders filter RegularMenuItems, MenuCategories or the data
' service's discounts and replace the cached field with a new list. The helpers cover day-of-week
' availability, a retail-category check, a fallback button color, a cloud rewards-card status
' request, toggling the manual credit card type and highlighting the selected category button.
' Each method catches its own exceptions, logs them and returns a fallback value where it has a
' result.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits ViewModels.Base.BaseViewModel
#Region "Populate Items Control Collections"

    ''' <summary>
    ''' Populates a custom list of Favorite Items.
    ''' </summary>
    Public Sub GetRetailFavorites()
        Try
            Dim retailItemList As New List(Of RegularMenu)
            ' A null RetailFavorite flag counts as False, so such items are left out.
            For Each ri As RegularMenu In RegularMenuItems
                If ri.RetailFavorite.GetValueOrDefault Then retailItemList.Add(ri)
            Next
            retailFavoritesList = New List(Of RegularMenu)(retailItemList)
            retailItemList = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Only discounts that DiscountIsValidNow accepts at the moment of the call are kept, so the
    ''' list has to be rebuilt to reflect a later time.
    ''' </summary>
    Public Sub GetDiscountsAll()
        Try
            Dim DiscountList As New List(Of Discount)
            For Each d As Discount In Dataservice.Discounts
                If DiscountIsValidNow(d) Then DiscountList.Add(d)
            Next
            DiscountsAllList = New ObservableCollection(Of Discount)(DiscountList)
            DiscountList = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub GetRetailItemsAll()
        Try
            Dim retailItemList As New List(Of RegularMenu)
            ' The result is grouped in category order. For each retail category, every menu item
            ' is scanned for a matching MenuCategoryId.
            For Each mc As MenuCategory In MenuCategories
                If mc.IsRetail = True Then
                    For Each i As RegularMenu In RegularMenuItems
                        If i.MenuCategoryId = mc.MenuCategoryId Then
                            retailItemList.Add(i)
                        End If
                    Next
                End If
            Next
            retailItemsAll = retailItemList
            retailItemList = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Function RegularMenuWeekdayConverter(r As RegularMenu) As Boolean
        Try
            If r.RestrictDays = False Then Return True
            ' Weekday(Now) uses the default Sunday start, so Sunday gives 1 and Saturday gives 7.
            ' For example, a Wednesday gives 4 and reads Day4. A null day flag hides the item, but
            ' an exception falls through to True and shows it.
            Select Case Weekday(Now)
                Case 1 : Return r.Day1.GetValueOrDefault
                Case 2 : Return r.Day2.GetValueOrDefault
                Case 3 : Return r.Day3.GetValueOrDefault
                Case 4 : Return r.Day4.GetValueOrDefault
                Case 5 : Return r.Day5.GetValueOrDefault
                Case 6 : Return r.Day6.GetValueOrDefault
                Case Else : Return r.Day7.GetValueOrDefault
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return True
        End Try
    End Function

    Private Sub GetPriceByWeightList()
        Dim tempPb As PriceByWeightList
        Try
            priceByWeightList = New List(Of PriceByWeightList)
            ' A missing Price or multiplier is stored as 0. If an exception is thrown partway
            ' through, the entries already added stay in the list.
            For Each rm In RegularMenuItems.Where(Function(x) x.PriceByWeight = True).ToList
                tempPb = New PriceByWeightList
                tempPb.Price = rm.Price.GetValueOrDefault
                tempPb.PriceByWeightMultiplier = rm.PriceByWeightMultiplier.GetValueOrDefault
                tempPb.PriceByWeightSuffix = rm.PriceByWeightSuffix
                tempPb.RegularItemId = rm.RegularItemId
                priceByWeightList.Add(tempPb)
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Function MenuCategoryIsRetail(menuCategoryId As Integer) As Boolean
        Try
            ' For an unknown id, mc is Nothing, so mc?.IsRetail... yields Nothing and the If turns
            ' that into False.
            Dim mc = MenuCategories.Where(Function(x) x.MenuCategoryId = menuCategoryId).FirstOrDefault
            Return If(mc?.IsRetail.GetValueOrDefault, False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Function ColorCheck(color As String) As String
        Try
            ' A color that fails the check becomes "DarkSlateGray". If the check itself throws,
            ' the original string is returned unchanged.
            Return If(MiscUtilities.IsColorNotAsync(color), color, "DarkSlateGray")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return color
        End Try
    End Function
#End Region

    Private Function RewardsCardStatus(card As CloudClient.Card) As CloudClient.Card
        Try
            ' The card is sent as JSON and the call blocks on .Result until the cloud response
            ' arrives. Any failure, including bad JSON, returns Nothing.
            Dim res = Dataservice.CloudServiceClient.PostRequest(CloudClient.DatabaseRoutines.CloudServiceTransactionType.RewardsCardStatus, "api/rewards/cardstatus",
                                                                 Newtonsoft.Json.JsonConvert.SerializeObject(card)).Result
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of CloudClient.Card)(res)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Sub SaveLoyaltyCardBonus()
        Try
            'check if the card has been presented
            If RewardsEnabled AndAlso Len(CurrentOrderInfo.LoyaltyCard.TrackData) > 0 Then
                Dim transaction As New CloudClient.LoyaltyCardTransaction
                transaction.PosStationId = MiscUtilities.GetPosStationId
                transaction.TrackData = CurrentOrderInfo.LoyaltyCard.TrackData
                ' The cashier name is cut to at most 50 characters.
                transaction.Cashier = Left(CurrentUser.FullNameFirstLast, 50)
                transaction.TransactionType = 0  'Add bonus to balance
                transaction.Amount = CurrentOrderInfo.LoyaltyBonusAmount.GetValueOrDefault
                transaction.OrderId = LastOrderIdSubmitted
                transaction.OrderTotal = _CurrentOrderInfo.OrderTotal
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Sub

    Private Sub SaveLoyaltyCardCustomer()
        Try

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Sub

    Private Sub SetManualCreditCardType(cardType As Integer)
        Try
            ' Choosing the same type again clears it. For example, with 2 selected, passing 2 sets
            ' 0 and passing 3 sets 3. An exception also resets it to 0.
            If cardType <> ManualCreditCardType Then
                ManualCreditCardType = cardType
            Else
                ManualCreditCardType = 0
            End If
        Catch ex As Exception
            ManualCreditCardType = 0
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SetMenuCategoryButtonColors()

        Try
            For Each cat As MenuCategory In MenuCategoriesVisible
                ' The selected category is drawn red on white, and every other visible category
                ' gets its Original colors back, so moving the selection restores the previous
                ' button.
                If cat.MenuCategoryId = SelectedMenuCategoryId Then
                    cat.dnButtonBackground = "Red"
                    cat.dnButtonForeground = "White"
                Else
                    cat.dnButtonBackground = cat.OriginaldnButtonBackground
                    cat.dnButtonForeground = cat.OriginaldnButtonForeground
                End If
            Next

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


#Region "Animations"


#End Region

End Class
End Namespace
