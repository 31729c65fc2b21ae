' Methods of the order-entry view model for the guest check's item actions: tapping an item's
' quantity, changing a weighed item's weight, adding a guest name or item note, and adding a misc
' modifier. Each action sets view-model flags and either opens the on-screen keyboard or sends a
' XamarinPushMessage through WeakReferenceMessenger.Default to bring up a page. ItemQtyClicked
' sets SelectedOrderItem and CurrentOrderInfo.CurrentGuestId. Every method catches any exception
' and passes it to ErrorLog.WriteErrorLog, so a failure leaves the flags as far as they were set.
Imports LormeTia
Imports LormeTia.Enums
Imports CloudClient
Imports Xamarin.Forms
Imports LormeTia.RestoSuite10Generic
Imports LormeTia.StandardMessages
Imports SettingsHelpers
Imports Xamarin.Essentials
Imports CommunityToolkit.Mvvm.Messaging
Imports NormeVia.ViewModels.Base

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    Private Async Function ChangeWeight() As Task

        Try

            ' Switches the scale panel to manual weight entry with an empty input, and turns off
            ' both scale add-item buttons while the weight of an existing item is being changed.
            IsWeightChange = True
            ScaleAddItemEnabled = False
            ScaleManualAddItemEnabled = False
            ManualWeight = ""
            WeightMode = eWeightMode._manualWeight
            ScaleNumberPadVisible = True
            ScaleVisible = True
            ScaleSettingsVisible = False

            ' Totals are recomputed before the customer display weight page is pushed.
            GetTotals(CurrentOrderInfo, GuestCheckList)

            WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.CustomerDisplayWeight})

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddGuestName() As Task

        Try

            ' The prompt title carries the selected item's guest number, and the item's guid and
            ' guest id are passed so the entered name can be tied to that guest.
            ShowKeyboard(eOnScreenKeyboardType.ChangeGuestName, "ADD A NAME FOR GUEST " & SelectedOrderItem.GuestId.GetValueOrDefault, 20, SelectedOrderItem.OrderItemGuid, "", SelectedOrderItem.GuestId.GetValueOrDefault, False)

            ' Hides the quantity panel and reloads the current menu category so the view returns
            ' to the menu behind the keyboard.
            QuantityVisible = False

            Await MenuCategorySelected(SelectedMenuCategoryId)

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddItemNotes() As Task

        Try
            ' Same flow as the guest name prompt, but the title uses the item name and 0 is passed
            ' in the guest id position.
            ShowKeyboard(eOnScreenKeyboardType.ChangeItemNote, "ADD A NOTE FOR " & SelectedOrderItem.ItemName, 50, SelectedOrderItem.OrderItemGuid, "", 0, False)

            QuantityVisible = False

            Await MenuCategorySelected(SelectedMenuCategoryId)
        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddMiscModifier() As Task

        Try

            ' Misc fields are cleared before the misc flag is set, so the misc modifier page opens
            ' with empty inputs.
            ResetMiscFields()

            IsMiscModifier = True

            WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.MiscModifier})

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function ItemQtyClicked(orderItemGuid As String) As Task


        Try

            ' While the split-by-item view is shown, quantity taps do nothing.
            If SplitByItemVisible Then

                Exit Function

            End If

            Dim lOrderItem As TicketDetail = New TicketDetail

            ' Exit For leaves only the inner loop, so the remaining guest checks are still
            ' scanned. If no guid matches, the new TicketDetail created above is used.
            For Each guestCheck In GuestCheckList

                For Each orderItem In guestCheck.OrderItems

                    If orderItem.OrderItemGuid = orderItemGuid Then

                        lOrderItem = orderItem

                        Exit For

                    End If

                Next

            Next

            ' Misc modifier lines get no detail panel. The menu category is reloaded and the
            ' quantity panel stays hidden.
            If lOrderItem.ItemType = eItemTypeId.Misc_Modifier Then

                Await MenuCategorySelected(SelectedMenuCategoryId)

                QuantityVisible = False

            Else

                SelectedOrderItem = lOrderItem
                CurrentOrderInfo.CurrentGuestId = lOrderItem.GuestId.GetValueOrDefault

                SetCurrentGuestsText()

                ' Add buttons need both no bar tab (BarTabId 0) and a new item. Deduct buttons
                ' need only a new item.
                QuantityAddButtonsEnabled = CurrentOrderInfo.BarTabId = 0 And lOrderItem.ItemStatusID = eItemStatusID.NewItem
                QuantityDeductButtonsEnabled = lOrderItem.ItemStatusID = eItemStatusID.NewItem

                TimeBasedOrderItemStart = lOrderItem.HoldDateTime.GetValueOrDefault

                ChangeQuantityLineItemDiscountAmountFixed = ""
                ChangeQuantityLineItemDiscountAmountPercent = ""
                ChangeQuantityLineItemDiscountType = 0

                ChangeQuantityOriginalQty = lOrderItem.Qty

                If lOrderItem.ItemStatusID = eItemStatusID.NewItem Then

                    RemoveItemButtonEnabled = True

                Else

                    ' An item that is already sent can be removed with the remove-items
                    ' permission. The override permission also allows it, but only on a device
                    ' that is not Android.
                    RemoveItemButtonEnabled = CurrentUser.CurrentPermission.AllowRemoveItems.Value OrElse (CurrentUser.CurrentPermission.AllowOverride.Value AndAlso Not StartupParameters.IsAndroidDevice)

                End If

                StopTimerButtonVisible = lOrderItem.ItemStatusID.Value = eItemStatusID.TimeBasedActive

                If lOrderItem.ItemType = eItemTypeId.Menu_Item Then

                    ' Modifiers can change only for a new menu item with at least one modifier
                    ' group. Required-group highlights are then reset to transparent and black.
                    ChangeQuantityModifiersEnabled = GetRegularMenuItemModifiersSelectedCount(lOrderItem.ItemId.Value).TotalGroupsCount > 0 And lOrderItem.ItemStatusID.Value = eItemStatusID.NewItem

                    If ChangeQuantityModifiersEnabled Then

                        For Each modifierGroupHeader In ModifierGroupHeaders

                            modifierGroupHeader.RequiredBackgroundColor = "Transparent"

                            modifierGroupHeader.RequiredTextColor = "Black"

                        Next

                    End If

                ElseIf lOrderItem.ItemType = eItemTypeId.Bar_Menu_Item Then

                    ChangeQuantityModifiersEnabled = GetBarMenuModifiersZoom(lOrderItem.ItemId.Value) And lOrderItem.ItemStatusID.Value = eItemStatusID.NewItem

                Else

                    ChangeQuantityModifiersEnabled = False

                End If

                ChangeQuantityHoldItemVisible = lOrderItem.ItemStatusID = eItemStatusID.NewItem
                ChangeQuantityHoldItemUndoVisible = lOrderItem.ItemStatusID = eItemStatusID.HoldItem
                RemoveItemUndoButtonVisible = lOrderItem.ItemStatusID = eItemStatusID.RemoveItem
                RemoveItemButtonVisible = Not lOrderItem.ItemStatusID = eItemStatusID.RemoveItem

                GuestNameVisible = CurrentOrderInfo.OrderType.ShowGuestSelect

                CompItemUndoButtonVisible = lOrderItem.ItemStatusID.Value = eItemStatusID.CompItem

                ' The comp button is hidden only when the item is already comped and the user has
                ' comp permission. Otherwise it shows.
                CompItemButtonVisible = Not (lOrderItem.ItemStatusID = eItemStatusID.CompItem AndAlso CurrentUser.CurrentPermission.AllowComp)

                If lOrderItem.ItemType = eItemTypeId.Menu_Item Then

                    ' Shown when the first regular menu item with this ItemId is priced by weight
                    ' and the user may change weights. If nothing matches, FirstOrDefault gives
                    ' the default value.
                    WeightChangeVisible = RegularMenuItems.Where(Function(x) x.RegularItemId = lOrderItem.ItemId).Select(Function(x) x.PriceByWeight).FirstOrDefault AndAlso CurrentUser.CurrentPermission.AllowWeightChange

                Else

                    WeightChangeVisible = False

                End If

                ' Moving the item to another guest needs more than one guest on the order.
                ChangeQuantityGuestEnabled = CurrentOrderInfo.Guests > 1

                HideAllPrompts()

                ResetOrderItemFields()

                QuantityVisible = True

                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.GuestCheckItemDetail})

            End If

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try


    End Function

End Class
End Namespace
