' Adds one regular menu item to the open order as a new ticket line. AddRegularMenuItemAsync finds
' the item, optionally runs server inventory checks, prices it (special price, then any active
' price rule from GetRegularItemActivePriceRuleId), rejects it when the bar tab limit would be
' passed, and adds it to the current guest's check. It then selects the new line, updates the pole
' display and modifier screen when they apply, and recomputes totals from GuestCheckList. Failures
' are logged or shown as notifications rather than thrown.
Imports LormeTia
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Messaging.Messages
Imports MobileEntities
Imports Newtonsoft.Json
Imports PosExtensions
Imports PosExtensions.POSExtenstionsXamarinStandard
Imports PosExtensions.Utilities
Imports PosViewModelsStandard.Models
Imports PosViewModelsStandard.Services
Imports SettingsHelpers
Imports Syncfusion.SfPopupLayout.XForms
Imports Xamarin.Essentials
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
#Disable Warning IDE1006 ' Naming Styles
Partial Public Class OrderEntryViewModel
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Returns the id of the price rule the server reports as active for this item and the current
    ''' order; it returns 0 when the item has no rules or any step throws, and callers treat 0 as
    ''' keeping the normal price.
    ''' </summary>
    Private Async Function GetRegularItemActivePriceRuleId(item As RegularMenu) As Task(Of Integer)
        Try
            ' Only rules with this item id and the regular-item type are sent, so a rule of
            ' another item type that shares the id is left out.
            Dim priceRules = Dataservice.PriceRules.
                                    Where(Function(x) x.ItemId = item.RegularItemId AndAlso x.ItemTypeId = Enums.eItemTypeId.RegularItem).ToList()

            If priceRules.Count = 0 Then
                Return 0
            End If
            ' LoyaltyCardId and OrderTypeId fall back to 0 when null, but CustomerTypeId is read
            ' through Customer directly, so a missing customer throws and the Catch returns 0.
            Dim priceRuleDTO As New PriceRuleDTO With {
                .CustomerTypeId = CurrentOrderInfo.Customer.CustomerTypeId,
                .LoyaltyCardId = If(CurrentOrderInfo.LoyaltyCardId, 0),
                .OrderTotal = CurrentOrderInfo.OrderTotal,
                .OrderTypeId = If(CurrentOrderInfo.OrderTypeId, 0),
                .PosStationId = MiscUtilities.GetPosStationId(),
                .PriceRules = priceRules
            }

            Return Await HttpClient.GetActivePriceRuleId(priceRuleDTO)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns True only once the item is in a guest check; it returns False when the id is not in
    ''' RegularMenuItems, an inventory check fails, the bar tab limit would be passed, or anything
    ''' throws.
    ''' </summary>
    Public Async Function AddRegularMenuItemAsync(regularItemId As Integer, Optional skipRetailInventoryCheck As Boolean = False, Optional isReorder As Boolean = False) As Task(Of Boolean)
        Try

            Dim regularItem = RegularMenuItems.FirstOrDefault(Function(x) x.RegularItemId = regularItemId)
        ' Starts as a passing result, so skipped checks leave nothing that blocks the add.
        Dim retailInventoryCheck As New VerifyRetailInventoryResult With {
                .RetailCount = 0,
                .IsSuccessful = True
            }

        If regularItem Is Nothing Then Return False

        ' Checks run only when not skipped and the TurnInventoryTrackingOn setting is true; the
        ' recipe check runs first for a quantity of 1, and the retail check runs only for items
        ' MenuItemIsRetail reports as retail.
        If skipRetailInventoryCheck = False Then
                If Await GetBooleanSetting("TurnInventoryTrackingOn") = True Then
                    Dim itemRecipeInventoryCheck = Await HttpClient.VerifyRetailItemRecipeInventory(regularItem.RegularItemId, 1)

                    If itemRecipeInventoryCheck.IsSuccessful = False Then

                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                .Message = itemRecipeInventoryCheck.NotValidMessage,
                                .MessageType = NotificationMessageType.Error
                                })
                        Return False
                    End If

                    If MenuItemIsRetail(regularItem.RegularItemId) Then

                        retailInventoryCheck = Await HttpClient.VerifyRetailInventory(regularItem, 1)

                        If retailInventoryCheck.IsSuccessful = False Then

                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                            .Message = retailInventoryCheck.NotValidMessage,
                            .MessageType = NotificationMessageType.Error
                        })
                        Return False
                    End If


                    End If

                End If
            End If

            'Add the item to the current guest's check, or to a new check for that guest
            Dim price As Double = SpecialPriceRegularMenuItem(regularItem)

            'Add the priceRuleId
            Dim activePriceRuleId = Await GetRegularItemActivePriceRuleId(regularItem)

            ' A positive rule id replaces the special price with the rule's price; for example, a
            ' special price of 5.00 and rule 7 pricing the item at 4.00 gives 4.00, while a rule
            ' id of 0 keeps 5.00.
            If activePriceRuleId > 0 Then
                price = GetRegularItemPriceFromPriceRule(regularItem, activePriceRuleId)
            End If

            ' The limit is checked with the final price before any line is built, so a rejected
            ' item leaves the guest checks unchanged.
            If BarTabIsOverLimit(price, Enums.eItemTypeId.RegularMenuItem, regularItemId) Then Return False

            Dim orderItem As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString}
            With regularItem
                orderItem.Qty = 1
                orderItem.InitialQty = 1
                orderItem.UserId = CurrentUser.UserId
                orderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.NewItem
                orderItem.ItemId = .RegularItemId
                orderItem.ItemType = Enums.eItemTypeId.RegularItem
                orderItem.ItemName = .ItemName
                'This price could change, so save it with the item.
                orderItem.PriceEach = price
                orderItem.PriceTotal = price
                ' Keeps the menu price (0 when null) beside PriceEach, which may come from a
                ' special price or a price rule.
                orderItem.OriginalPrice = .Price.GetValueOrDefault
                orderItem.TaxRateId = .TaxRateId
                orderItem.MenuCategoryId = .MenuCategoryId
                orderItem.TakeoutNonTaxable = .TakeoutNonTaxable
                orderItem.ExcludeFromDiscounts = .ExcludeFromDiscounts
                orderItem.InventoryAdjust = 1
                orderItem.Modifiers = New System.Collections.ObjectModel.ObservableCollection(Of TicketDetail)
                orderItem.HoldTime = Now
                'Add a random guid
                'Needed since update order item will go to all with the same guid.
                orderItem.OrderItemGuid = Guid.NewGuid.ToString
                orderItem.PrepText = .PrepText
                orderItem.PrepPrinterString = MiscUtilities.PrepPrinterBinaryString(.Prep1, .Prep2, .Prep3, .Prep4, .Prep5, .Prep6, .Prep7, .Prep8, .Prep9, .Prep10, .Prep11, .Prep12)
                orderItem.LabelPrinterString = MiscUtilities.LabelPrinterBinaryString(.Label1, .Label2, .Label3, .Label4, .Label5)
                orderItem.RevenueCenterId = .RevenueCenterId
            End With

            Dim guestCheck = GuestCheckList.FirstOrDefault(Function(x) x.GuestID = CurrentOrderInfo.CurrentGuestId)
            If guestCheck Is Nothing Then
                ' The new check takes the current guest id, or 0 when there is none.
                guestCheck = New GuestCheck With {.GuestID = CurrentOrderInfo.CurrentGuestId.GetValueOrDefault}
                GuestCheckList.Add(guestCheck)
            End If
            guestCheck.OrderItems.Add(orderItem)
            ' Selecting the new line and refreshing the selected index point the guest check
            ' display at the item just added.
            SelectedOrderItem = orderItem
            SetGuestCheckSelectedItemIndex()
            QuantityVisible = False

            'Add reorder text
            If isReorder Then
                ' This runs after the line is already in the check and replaces the prep text
                ' copied from the menu item with a prefixed copy.
                orderItem.PrepText = "REORDER " & regularItem.PrepText
            End If

            If poleDisplayEnabled Then PoleDisplayOutput(orderItem.ItemName, FormatCurrency(orderItem.PriceEach), False)

            'Show the modifiers screen when the item has modifiers
            If modifierMap IsNot Nothing AndAlso modifierMap.Any(Function(m) m.RegularItemId = regularItem.RegularItemId) Then
                ' Loads this item's modifiers before the screen opens, so the screen shows them.
                GetModifiers(regularItem.RegularItemId)
                Await ShowModifiers()
            End If


        ' Totals are recomputed after any modifier step, across the whole GuestCheckList.
        GetTotals(CurrentOrderInfo, GuestCheckList)

            Return True

        Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
        Return False
    End Try

    End Function
    ''' <summary>
    ''' Opens the modifier screen through the guest check button handler with the
    ''' QUANTITYSHOWMODIFIERS command; errors are logged and not passed back to the caller.
    ''' </summary>
    Private Async Function ShowModifiers() As Task

        Try

            'Show the modifiers screen
            Await GuestCheckButtonClicked("QUANTITYSHOWMODIFIERS")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
