Imports Welsanex.Emv.Core.Desktop
Imports Welsanex.Emv.Core.Desktop.WelsanexOrderTraxEntities
Imports LormeTia
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers
Imports Xamarin.Essentials
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Button ids: "100" commits, "99" clears, "88" closes the pad, and any other id is treated as
    ''' a digit.
    ''' </summary>
    Private Async Function PriceChangeNumberPadButtonClicked(buttonId As String) As Task
        Try
            PriceChangeErrorVisible = False
            Select Case buttonId
                Case "100"
                    If IsNumeric(PriceChangeText) Then
                        ' The price and the approving user are set together, and totals are
                        ' recomputed before the pad closes.
                        SelectedOrderItem.PriceEach = CDbl(PriceChangeText)
                        SelectedOrderItem.PriceChangeUserId = CurrentUser.UserId
                        PriceChangeVisible = False
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage)
                        PriceChangeText = ""
                    Else
                        PriceChangeErrorVisible = True
                        ' Leaves the pad open with the error shown, so the entry can be corrected.
                        Exit Try
                    End If

                Case "99"
                    PriceChangeText = String.Empty
                    OnPropertyChanged("PriceChangeText")
                Case "88"
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                    PriceChangeVisible = False
                Case Else
                    Dim newText As String = String.Empty
                    If Len(_PriceChangeText) < NumberPadInputLimit Then
                        ' The digit is passed as its character code to CurrencyField, so "7"
                        ' becomes 55.
                        newText = PriceChangeText & buttonId.ToString
                        PriceChangeText = _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, False)
                    End If
                    OnPropertyChanged("PriceChangeText")
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' For order types that force a beverage: False when a guest check with items has no item of
    ''' the mandatory beverage category (the numeric setting MandatoryBeverageCatId); True when
    ''' every such check has one, or when no category is set.
    ''' </summary>
    Private Async Function MandatoryBeverageSelected() As Task(Of Boolean)
        Try
            Dim mandatoryBeverageCatId As Integer = CInt(Await GetNumericSetting("MandatoryBeverageCatId"))
            If mandatoryBeverageCatId = 0 Then Return True
            Return GuestCheckList.Where(Function(g) g.OrderItems.Count > 0).
                All(Function(g) g.OrderItems.Any(Function(i) i.MenuCategoryId.GetValueOrDefault = mandatoryBeverageCatId))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(MandatoryBeverageSelected))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads what the order entry screen shows, when the start sends ViewModelInitialSetupMessage:
    ''' the menu categories first (the bar menu takes their tax rates), then the regular menu (the
    ''' retail and weight lists are taken from it), the modifiers, the bar menu, specials, combos,
    ''' discounts and item counters. Each loader logs its own failure and the next one still runs.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            orderMenuItemsAlphabetically = Await GetBooleanSetting("OrderMenuItemsAlphabetically")
            itemNameLength = CInt(Await GetNumericSetting("GuestCheckItemNameWidth"))
            NumberPadInputLimit = CInt(Await GetNumericSetting("NumberPadInputLimit"))
            Await GetMenuCategories()
            Await GetRegularMenu()
            GetRetailFavorites()
            GetRetailItemsAll()
            GetPriceByWeightList()
            Await GetModifierGroups()
            Await GetModifierMap()
            Await GetModifiers()
            Await GetModifierLevels()
            Await GetRegularMenuSpecials()
            Await GetBarMenu()
            Await GetBarModifiers()
            Await GetBarPrep()
            Await GetBarMenuSpecials()
            Await GetBarRecipeCategories()
            Await GetBarRecipies()
            Await GetCombos()
            GetDiscountsAll()
            Await GetMenuItemCounters()
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(InitialSetup))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The regular menu items of this device (menu/RegularMenu); on failure the list stays as it was.
    ''' </summary>
    Private Async Function GetRegularMenu() As Task
        Try
            RegularMenuItems = New List(Of RegularMenu)(Await HttpClient.RegularMenu(orderMenuItemsAlphabetically, StartupParameters.IsAndroidDevice()))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetRegularMenu))
        End Try
    End Function

    ''' <summary>
    ''' LineItemDiscountMethod 0 means a fixed amount and 1 means a percentage.
    ''' </summary>
    Private Async Function LineItemDiscountClicked(buttonId As String) As Task
        Try
            Select Case buttonId
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    If LineItemDiscountMethod = 0 Then
                        If Len(LineItemDiscountAmountText) < NumberPadInputLimit Then
                            Dim newText As String = LineItemDiscountAmountText & buttonId
                            LineItemDiscountAmountText = _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, True)
                        End If
                        ' A fixed discount is capped at the item's total price, which includes
                        ' modifiers only when that setting is on.
                        Dim maximumLineDiscount = Me.GetSelectedOrderItemTotalPrice(lineItemDiscountsIncludeModifiers, SelectedOrderItem.OrderItemGuid)
                        If LineItemDiscountAmountText > maximumLineDiscount Then
                            LineItemDiscountAmountText = maximumLineDiscount.ToString
                        End If
                    ElseIf If(IsNumeric(LineItemDiscountAmountText), CDbl(LineItemDiscountAmountText), 0) < lineItemDiscountsMaximumPercentage Then

                        ' Digits are accepted only while the value is below the maximum, and the
                        ' result is clamped. With a maximum of 50, typing 6 then 0 gives 50.
                        Dim newText As String = LineItemDiscountAmountText & buttonId
                        LineItemDiscountAmountText = If(fractionalPercentageDiscounts, _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, True), LineItemDiscountAmountText & buttonId)
                        If If(IsNumeric(LineItemDiscountAmountText), CDbl(LineItemDiscountAmountText), 0) > lineItemDiscountsMaximumPercentage Then
                            LineItemDiscountAmountText = lineItemDiscountsMaximumPercentage.ToString
                        End If
                    End If
                Case "99"
                    LineItemDiscountAmountText = String.Empty

                Case "100"
                    Dim amt As String = Replace(LineItemDiscountAmountText, "%", String.Empty)

                    If IsNumeric(amt) Then
                        ' A percentage becomes an amount: 15% of 20.00 is 3.00. The entered
                        ' figure, here 15, is kept as the value.
                        SelectedOrderItem.LineItemDiscountAmount = If(LineItemDiscountMethod = 0, CDbl(amt), CDbl(amt) * Me.GetSelectedOrderItemTotalPrice(lineItemDiscountsIncludeModifiers, SelectedOrderItem.OrderItemGuid) * 0.01)
                        SelectedOrderItem.LineItemDiscountValue = CDbl(amt)
                        SelectedOrderItem.LineItemDiscountType = LineItemDiscountMethod
                        SelectedOrderItem.LineItemDiscountText = If(LineItemDiscountMethod = 0, TT_FIXEDDISCOUNT, amt & "% " & TT_DISCOUNT)
                        SelectedOrderItem.LineDiscountUserId = CurrentUser.UserId
                        LineItemDiscountAmountText = String.Empty
                        LineItemDiscountVisible = False
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage)
                    Else
                        DiscountErrorVisible = True
                        ' The discount panel stays open with the error shown.
                        Exit Try
                    End If
                Case "FIXED"
                    ' The text is cleared so a figure entered for one method is not read as the
                    ' other.
                    LineItemDiscountMethod = 0
                    LineItemDiscountAmountText = String.Empty
                Case "PERCENTAGE"
                    LineItemDiscountMethod = 1
                    LineItemDiscountAmountText = String.Empty
                Case "LINEITEMDISCOUNTSHIDE"
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                    LineItemDiscountVisible = False
                Case "CLEAR"

                    ' Every discount field is reset and the totals are recomputed before the menu
                    ' is shown again.
                    SelectedOrderItem.LineItemDiscountAmount = 0
                    SelectedOrderItem.LineItemDiscountValue = 0
                    SelectedOrderItem.LineItemDiscountType = 0
                    SelectedOrderItem.LineItemDiscountText = String.Empty
                    LineItemDiscountAmountText = String.Empty
                    LineItemDiscountVisible = False

                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    Await MenuCategorySelected(SelectedMenuCategoryId)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' True when adding an item at this price takes a bar-tab order past its tab amount (the
    ''' BarTab.Amount that the tab was started with). The item is remembered, the over-limit
    ''' screen is shown and the item is not added; BarTabLimitOverrideAddItem adds it later.
    ''' Orders without a tab, tabs without an amount and an override in progress are never over.
    ''' </summary>
    Private Function BarTabIsOverLimit(price As Double, itemType As Enums.eItemTypeId, itemId As Integer) As Boolean
        Try
            If Not BarTabIsOverLimitAddRound(price) Then Return False
            barTabLimitOverrideItemType = itemType
            barTabLimitOverrideItemId = itemId
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarTabIsOverLimit))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the order total plus the amount to add is more than the tab amount; shows the
    ''' over-limit screen then.
    ''' </summary>
    Private Function BarTabIsOverLimitAddRound(amountToAdd As Double) As Boolean
        Try
            If barTabLimitOverrideAllowed OrElse CurrentOrderInfo.BarTabId.GetValueOrDefault = 0 OrElse CurrentOrderInfo.BarTab Is Nothing Then Return False
            Dim tabLimit As Double = CurrentOrderInfo.BarTab.Amount.GetValueOrDefault
            If tabLimit <= 0 OrElse CurrentOrderInfo.OrderTotal.GetValueOrDefault + amountToAdd <= tabLimit Then Return False
            BarTabOverLimitVisible = True
            PushPage(StandardMessages.XamarinPageType.BarTabLimitView)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarTabIsOverLimitAddRound))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The price added to items while a price event is active (the event's AddAmount); 0 when no
    ''' event is active.
    ''' </summary>
    Public Function GetActiveEventAmount() As Double
        Try
            Dim lEventId As Integer = GetActiveEventId()
            Dim activeEvent As EventPricing = Dataservice.EventPricing.FirstOrDefault(Function(ep) ep.EventId = lEventId)
            Return If(activeEvent Is Nothing, 0, activeEvent.AddAmount.GetValueOrDefault)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetActiveEventAmount))
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Counts the modifier groups mapped to a regular menu item, and the mandatory ones among them.
    ''' </summary>
    Private Function GetRegularMenuItemModifiersSelectedCount(regularItemId As Integer) As RegularModifiersSelected
        Dim result As New RegularModifiersSelected
        Try
            Dim itemGroups = modifierMap.Where(Function(m) m.RegularItemId = regularItemId).ToList
            result.TotalGroupsCount = itemGroups.Count
            result.MandatoryGroupsCount = itemGroups.Where(Function(m) m.Mandatory.GetValueOrDefault).Count
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetRegularMenuItemModifiersSelectedCount))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' True when a bar modifier applies to the bar item's category (all categories or one of its
    ''' five), so the bar modifiers can be opened for it.
    ''' </summary>
    Private Function GetBarMenuModifiersZoom(barItemId As Integer) As Boolean
        Try
            Dim barItem = barMenuItems.FirstOrDefault(Function(x) x.BarItemId = barItemId)
            If barItem Is Nothing OrElse barModifiers Is Nothing Then Return False
            Dim catId = barItem.MenuCategoryId
            Return barModifiers.Any(Function(m) m.AllCategories.GetValueOrDefault OrElse
                                        m.Category1 = catId OrElse m.Category2 = catId OrElse m.Category3 = catId OrElse
                                        m.Category4 = catId OrElse m.Category5 = catId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetBarMenuModifiersZoom))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' How many more modifiers of a group the selected item may take: the group's MaximumAllowed
    ''' less the modifiers of that group already on the item, each counted by its level multiplier
    ''' (InventoryAdjust). A group without a maximum allows any number.
    ''' </summary>
    Private Function ModifierSelectedQtyAllowedToAdd(modifierGroupId As Integer) As Double
        Try
            Dim group = modifierGroups.FirstOrDefault(Function(g) g.OptionalGroupId = modifierGroupId)
            Dim maximumAllowed As Double = If(group Is Nothing, 0, group.MaximumAllowed.GetValueOrDefault)
            If maximumAllowed <= 0 Then Return Double.MaxValue
            Dim groupModifierIds = modifiers.Where(Function(x) x.OptionalGroupId = modifierGroupId).Select(Function(x) x.OptionalId).ToList
            Dim selectedCount As Double = SelectedOrderItem.Modifiers.Where(Function(m) groupModifierIds.Contains(m.ItemId.GetValueOrDefault)).
                                              Sum(Function(m) m.InventoryAdjust.GetValueOrDefault(1))
            Return maximumAllowed - selectedCount
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ModifierSelectedQtyAllowedToAdd))
            Return Double.MaxValue
        End Try
    End Function

End Class
End Namespace
