' Holds tablet settings, order-entry button states, surcharge and gratuity math, and the
' container-charge and bottle-deposit modifiers for the order entry view model. Tablet choices are
' written to device preferences or saved through Dataservice.HttpClient. Button states come from
' the current user's permissions and the guest checks' item count. Surcharge and gratuity code
' writes into a Ticket using rules from Dataservice.OrderTypes. The gratuity pad and the
' fixed-rate buttons set GratuityTypeID, which CalculateGratuity switches on, and then call
' GetTotals. Every method catches and logs its own exceptions, so a failure partway through leaves
' state partly updated instead of propagating.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports Microsoft.VisualBasic.CompilerServices
Imports PosExtensions._settleScreenClasses
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports Xamarin.Essentials

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Variables"

#End Region

    ''' <summary>
    ''' Stores the id as text under the "TabletId" preference, then fills TabletID by reading it
    ''' back through MiscUtilities.GetTabletId instead of assigning the argument directly.
    ''' </summary>
    Private Sub SetTabletId(id As Integer)
        Try
            Preferences.Set("TabletId", id.ToString())
            TabletID = MiscUtilities.GetTabletId()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetTabletId", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Tablet.vb", 32)
        End Try
    End Sub

    ''' <summary>
    ''' Persists the chosen receipt printer id as text in device preferences; no view model property
    ''' is updated here.
    ''' </summary>
    Private Sub TabletReceiptPrinterChange(receiptPrinterId As Integer)
        Try
            Preferences.Set("TabletReceiptPrinterId", receiptPrinterId.ToString())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TabletReceiptPrinterChange", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Tablet.vb", 48)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the current TabletStartWithWindows value on each call, whatever number is passed in.
    ''' </summary>
    Private Sub SaveTabletStartWithWindows(value As Integer)
        Try
            TabletStartWithWindows = Not TabletStartWithWindows
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveTabletStartWithWindows", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Tablet.vb", 64)
        End Try
    End Sub

    ''' <summary>
    ''' CBool turns 0 into False and any nonzero value into True. The flag is set on the view model
    ''' first and then saved remotely under the OrderEntryScreenTabletSettleButton key.
    ''' </summary>
    Private Sub SetTabletSettleButton(visible As Integer)
        Try
            Dim isVisible As Boolean = CBool(visible)
            TabletSettleButtonVisible = isVisible
            Dataservice.HttpClient.SaveBoolean("OrderEntryScreenTabletSettleButton", isVisible)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetTabletSettleButton", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Tablet.vb", 74)
        End Try
    End Sub

    ''' <summary>
    ''' Each action button follows the same pattern: enabled when the user holds that action's
    ''' permission, or holds AllowOverride on a non-Android device, and the guest checks contain at
    ''' least one item. With no items, every button below is disabled and the order total is hidden.
    ''' </summary>
    Private Sub EnableDisableUiControlsFromTotals(guestChecks As ObservableCollection(Of GuestCheck))
        Try
            SetSeparatorVisibility(guestChecks)
            ' Comp also requires that the order is not on a bar tab (BarTabId 0) and that no
            ' split-by-guest, combine or split-by-item panel is open. For example, a user with
            ' only AllowOverride on Android gets comp disabled even with items present.
            CompOrderButtonEnabled = (CurrentUser.CurrentPermission.AllowComp.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) And CurrentOrderInfo.BarTabId.Value = 0 AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0 AndAlso Not SplitByGuestVisible AndAlso Not CombineOrderVisible AndAlso Not SplitByItemVisible
            SubmitButtonEnabled = GuestCheckOrderItemsCount(GuestCheckList) > 0
            ' Makes the bound submit command re-query whether it can execute, so the button
            ' reflects the new item count.
            SubmitButtonCommand.NotifyCanExecuteChanged()
            TimeButtonEnabled = GuestCheckOrderItemsCount(GuestCheckList) > 0
            HoldAllButtonEnabled = (CurrentUser.CurrentPermission.AllowHold.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0
            CashButtonEnabled = (CurrentUser.CurrentPermission.OrderEntryScreenCashButton.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0
            CreditButtonEnabled = (CurrentUser.CurrentPermission.AllowCreditCardSale.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0
            SettleButtonEnabled = (CurrentUser.CurrentPermission.AllowSettle.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0
            DiscountButtonEnabled = (CurrentUser.CurrentPermission.AllowDiscounts.Value Or (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice())) AndAlso GuestCheckOrderItemsCount(GuestCheckList) > 0
            OrderTotalVisible = GuestCheckOrderItemsCount(GuestCheckList) > 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EnableDisableUiControlsFromTotals", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 270)
        End Try
    End Sub

    ''' <summary>
    ''' Loops over every order type and applies each one whose id matches the ticket. If two types
    ''' share an id, both apply, and their taxes add up.
    ''' </summary>
    Private Sub CalculateSurcharge(ByRef orderInfo As Ticket)
        Try
            For Each orderTypeItem As OrderType In Dataservice.OrderTypes
                If orderTypeItem.OrderTypeId = orderInfo.OrderTypeId Then
                    orderInfo.SurchargeText = orderTypeItem.SurchargeText & " " & orderTypeItem.OrderType1
                    ' SurchargeType 1 is a flat amount. Any other type is a rate applied to the
                    ' subtotal, or to subtotal minus discount when surchargeDeductDiscounts is
                    ' set. Example: rate 0.25, subtotal 40, discount 8 with deduction gives 0.25 *
                    ' 32 = 8.
                    If orderTypeItem.SurchargeType = 1 Then
                        orderInfo.SurchargeAmount = orderTypeItem.SurchargeAmount
                    Else
                        orderInfo.SurchargeAmount = If(Not surchargeDeductDiscounts, orderTypeItem.SurchargeAmount * orderInfo.Subtotal, orderTypeItem.SurchargeAmount * (orderInfo.Subtotal - orderInfo.Discount))
                    End If
                    ' Rate surcharges show their percentage in the text, so 0.25 appends " (25%)".
                    If orderTypeItem.SurchargeType <> 1 Then orderInfo.SurchargeText &= " (" & CStr(100 * orderTypeItem.SurchargeAmount.GetValueOrDefault()) & "%)"
                    ' Tax on the surcharge is added on top of whatever Tax1 to Tax3 already hold,
                    ' one share per tax slot, using the surcharge's own tax rate id. A zero
                    ' surcharge or tax rate id 5 adds nothing.
                    If orderInfo.SurchargeAmount > 0 AndAlso orderTypeItem.SurchargeTaxRateId <> 5 Then
                        orderInfo.Tax1 += orderInfo.SurchargeAmount * GetTaxRateValue(orderTypeItem.SurchargeTaxRateId, 1)
                        orderInfo.Tax2 += orderInfo.SurchargeAmount * GetTaxRateValue(orderTypeItem.SurchargeTaxRateId, 2)
                        orderInfo.Tax3 += orderInfo.SurchargeAmount * GetTaxRateValue(orderTypeItem.SurchargeTaxRateId, 3)
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CalculateSurcharge", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 341)
        End Try
    End Sub

    ''' <summary>
    ''' The string id is compared against the numeric cases by late-bound conversion. A non-numeric
    ''' id therefore throws inside the Select and is only logged.
    ''' </summary>
    Private Sub GratuityNumberPadButtonClicked(buttonId As String)
        Try
            GratuityAmountErrorVisible = False
            Select Case buttonId
                ' Enter: a numeric entry becomes a manually entered gratuity (type 5), totals are
                ' recomputed and the pad closes. Otherwise the error shows and the pad stays open.
                Case 100
                    If Versioned.IsNumeric(GratuityAmountText) Then
                        CurrentOrderInfo.GratuityTypeID = 5
                        CurrentOrderInfo.GratuityAmount = CDbl(GratuityAmountText)
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        GratuityNumberPadVisible = False
                        GratuityVisible = False
                    Else
                        GratuityAmountErrorVisible = True
                        Exit Sub
                    End If
                ' Clear empties the entry so typing starts over.
                Case 99
                    GratuityAmountText = String.Empty
                Case Else
                    Dim amountText As String = String.Empty
                    ' A digit is appended only while the text is shorter than NumberPadInputLimit;
                    ' once it is full, presses are ignored. Adding 48 turns the digit into its
                    ' character code, so "7" is passed as 55.
                    If Microsoft.VisualBasic.Strings.Len(GratuityAmountText) < NumberPadInputLimit Then
                        amountText = GratuityAmountText & buttonId.ToString()
                        GratuityAmountText = CurrencyField(amountText, CInt(CDbl(buttonId) + 48), False)
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GratuityNumberPadButtonClicked", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 370)
        End Try
    End Sub

    ''' <summary>
    ''' A fixed gratuity button passes its rate: the order takes the first of the four fixed rates
    ''' that equals it (gratuity types 1 to 4, which CalculateGratuity applies), and the gratuity
    ''' closes as the number pad's enter closes it.
    ''' </summary>
    Private Sub FixedGratuityButtonClicked(rate As Double)
        Try
            ' IndexOf gives the zero-based position of the first matching rate, so matching
            ' FixedGratuityAmount3 sets type 3. A rate matching none gives -1 + 1 = 0, which
            ' CalculateGratuity handles as the mandatory-gratuity case.
            CurrentOrderInfo.GratuityTypeID = Array.IndexOf({FixedGratuityAmount1, FixedGratuityAmount2, FixedGratuityAmount3, FixedGratuityAmount4}, rate) + 1
            GetTotals(CurrentOrderInfo, GuestCheckList)
            GratuityNumberPadVisible = False
            GratuityVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(FixedGratuityButtonClicked))
        End Try
    End Sub

    Private Sub CalculateGratuity(order As Ticket)
        ' This flag is not assigned in this method. Case 5 therefore keeps the amount already on
        ' the order unless it is set.
        Dim useEnteredGratuity As Boolean
        Try
            Dim originalGratuity As Double? = order.GratuityAmount
            Dim gratuityBase As Double
            Dim gratuityOrderType As OrderType
            gratuityBase = order.Subtotal.GetValueOrDefault()
            Dim ticketOrderTypeId As Integer? = order.OrderTypeId
            ' If no order type matches, this is Nothing, and the first member access below throws.
            ' The exception is logged and the gratuity is left as it was.
            gratuityOrderType = Dataservice.OrderTypes.Where(Function(ot) ot.OrderTypeId = ticketOrderTypeId).FirstOrDefault()
            Select Case order.GratuityTypeID
                ' Type 0 sets a gratuity only when the order type makes it mandatory and the guest
                ' count reaches its minimum. Otherwise the existing amount is left untouched.
                Case 0
                    If gratuityOrderType.MandatoryGratuity AndAlso order.Guests >= gratuityOrderType.MinimumGuestsForGratuity Then
                        If gratuityOrderType.ExcludeDiscountFromMandatoryGratuity Then
                            gratuityBase -= order.Discount.GetValueOrDefault()
                        End If
                        ' Without VAT, taxes are added to the base only when the order type
                        ' includes them. Under VAT the subtotal is treated as already holding the
                        ' taxes, so they are removed unless they are to be included. Example:
                        ' subtotal 100, excluded discount 10, included tax 8, rate 0.18 gives (100
                        ' - 10 + 8) * 0.18 = 17.64.
                        If Not VatTax Then
                            If gratuityOrderType.IncludeTaxInGratuityCalculation Then
                                gratuityBase += order.Tax1.GetValueOrDefault() + order.Tax2.GetValueOrDefault() + order.Tax3.GetValueOrDefault()
                            End If
                        Else
                            If Not gratuityOrderType.IncludeTaxInGratuityCalculation Then
                                gratuityBase -= order.Tax1.GetValueOrDefault() + order.Tax2.GetValueOrDefault() + order.Tax3.GetValueOrDefault()
                            End If
                        End If
                        order.GratuityAmount = gratuityBase * gratuityOrderType.GratuityAmount
                    End If
                ' Fixed-rate types adjust the base exactly as the mandatory case does, including
                ' its discount flag, but skip the mandatory and guest-count checks.
                Case 1, 2, 3, 4
                    If gratuityOrderType.ExcludeDiscountFromMandatoryGratuity Then
                        gratuityBase -= order.Discount.GetValueOrDefault()
                    End If
                    If Not VatTax Then
                        If gratuityOrderType.IncludeTaxInGratuityCalculation Then
                            gratuityBase += order.Tax1.GetValueOrDefault() + order.Tax2.GetValueOrDefault() + order.Tax3.GetValueOrDefault()
                        End If
                    Else
                        If Not gratuityOrderType.IncludeTaxInGratuityCalculation Then
                            gratuityBase -= order.Tax1.GetValueOrDefault() + order.Tax2.GetValueOrDefault() + order.Tax3.GetValueOrDefault()
                        End If
                    End If
                    Select Case order.GratuityTypeID
                        Case 1
                            order.GratuityAmount = gratuityBase * FixedGratuityAmount1
                        Case 2
                            order.GratuityAmount = gratuityBase * FixedGratuityAmount2
                        Case 3
                            order.GratuityAmount = gratuityBase * FixedGratuityAmount3
                        Case 4
                            order.GratuityAmount = gratuityBase * FixedGratuityAmount4
                    End Select
                ' Type 5 keeps the amount the pad stored on enter, held in originalGratuity. The
                ' number-pad text is reread only when it is numeric and useEnteredGratuity is set.
                Case 5
                    If Versioned.IsNumeric(GratuityAmountText) And useEnteredGratuity Then
                        order.GratuityAmount = CDbl(GratuityAmountText)
                    Else
                        order.GratuityAmount = originalGratuity
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CalculateGratuity", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 432)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a takeout modifier carrying the container charge for the selected order item. It is
    ''' linked to that item through OrderItemGuid and has the same quantity.
    ''' </summary>
    Private Sub AddTakeout(containerCharge As Double)
        Try
            Dim takeoutItem As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString()}
            Dim itemQty As Double? = SelectedOrderItem.Qty
            With takeoutItem
                .ItemId = 0
                .ItemStatusID = eItemStatusID.NewItem
                .ItemType = eItemTypeId.Takeout
                .ItemName = containerChargeText
                .IsModifier = True
                .IsModifier = True
                .Qty = itemQty
                ' The charge and its total go through FormatNumber at two decimals and back
                ' through CDbl, so both are stored rounded. Example: quantity 3 at 0.50 gives a
                ' PriceTotal of 1.50.
                .PriceEach = CDbl(Microsoft.VisualBasic.Strings.FormatNumber(containerCharge, 2, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                .PriceTotal = CDbl(Microsoft.VisualBasic.Strings.FormatNumber(itemQty * containerCharge, 2, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                .OriginalPrice = .PriceEach
                .PrepText = .ItemName
                .PreptextLanguage2 = .ItemName
                .OrderItemGuid = SelectedOrderItem.OrderItemGuid
                .InventoryAdjust = 1
                ' Shows the modifier name and its total, formatted as currency, on the pole
                ' display.
                PoleDisplayOutput(.ItemName, Microsoft.VisualBasic.Strings.FormatCurrency(.PriceTotal, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault), False)
            End With
            SelectedOrderItem.Modifiers.Add(takeoutItem)
            ' Runs after the modifier is added, so modifier levels are reset only once the charge
            ' is attached.
            ResetModifierLevels()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddTakeout", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 468)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a bottle-deposit modifier the same way the takeout charge is built: same quantity,
    ''' two-decimal rounding, link to the parent item and pole display output.
    ''' </summary>
    Private Sub AddBottleDeposit(bottleDeposit As Double)
        Try
            Dim depositItem As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString()}
            Dim itemQty As Double? = SelectedOrderItem.Qty
            With depositItem
                .ItemId = 0
                .ItemStatusID = eItemStatusID.NewItem
                .ItemType = eItemTypeId.BottleDeposit
                .ItemName = bottleDepositText
                .IsModifier = True
                .Qty = itemQty
                .PriceEach = CDbl(Microsoft.VisualBasic.Strings.FormatNumber(bottleDeposit, 2, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                .PriceTotal = CDbl(Microsoft.VisualBasic.Strings.FormatNumber(itemQty * bottleDeposit, 2, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                .OriginalPrice = .PriceEach
                .PrepText = .ItemName
                .PreptextLanguage2 = .ItemName
                .OrderItemGuid = SelectedOrderItem.OrderItemGuid
                .InventoryAdjust = 1
                PoleDisplayOutput(.ItemName, Microsoft.VisualBasic.Strings.FormatCurrency(.PriceTotal, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault), False)
            End With
            ' Attaches the deposit to the selected item and then resets modifier levels, in the
            ' same order as the takeout charge.
            SelectedOrderItem.Modifiers.Add(depositItem)
            ResetModifierLevels()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddBottleDeposit", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Totals.vb", 502)
        End Try
    End Sub
End Class
End Namespace
