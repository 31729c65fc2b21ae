' Handles the modifier side of order entry for the current SelectedOrderItem: enforcing mandatory
' modifier groups, opening and closing modifier pages, removing modifiers, pricing modifiers
' against a group's included allowance, and toggling modifier level buttons. The shared state is
' SelectedOrderItem and its Modifiers collection, matched by ItemId against the OptionalId of
' modifiers in RegularMenuItemModifierGroupsSelected, with modifierGroups supplying the groups'
' normal colours. MandatoryModifierCheckCurrentItem gates every exit from the modifier screen:
' ModifierScreenHide, ModifierScreenUpXamarin and ModifierScreenUpMaui send their navigation
' messages through WeakReferenceMessenger only when it passes. Every method catches its own
' exceptions and logs them through WriteErrorLog, returning a fallback value where it has a
' result.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Counts the mandatory groups that have at least one selected modifier and compares that with
    ''' the number of mandatory groups, recolouring the groups along the way. For example, with
    ''' three mandatory groups of which two are covered, 2 &lt; 3, so the required-modifier message
    ''' is shown and False is returned.
    ''' </summary>
    Private Function MandatoryModifierCheckCurrentItem() As Boolean
        Try
            Dim checkedMandatoryGroups As Integer
            Dim orderDetailsItemModifiers As New ObservableCollection(Of TicketDetail)
            Dim mandatoryGroupCounter As Integer
            Dim selectedModifierGroupIds As New List(Of Integer)
            Dim IdsOfMandatoryGroups As New List(Of Integer)

            If SelectedOrderItem.OrderItemGuid = "neworder" Then
                Return True
            End If

            ' Only non-retail regular menu items that are not priced by weight are checked; every
            ' other item passes at once.
            If SelectedOrderItem.ItemType <> eItemTypeId.RegularItemMenuItem OrElse SelectedOrderItem.PriceByWeight OrElse (SelectedOrderItem.ItemType = eItemTypeId.RegularItemMenuItem AndAlso MenuItemIsRetail(SelectedOrderItem.ItemId)) Then Return True

            orderDetailsItemModifiers = SelectedOrderItem.Modifiers

            ' With no groups loaded there is nothing to enforce.
            If RegularMenuItemModifierGroupsSelected Is Nothing Then Return True
            Dim modifierGroupsWhereMandatory = RegularMenuItemModifierGroupsSelected.Where(Function(x) x.Mandatory)
            mandatoryGroupCounter = modifierGroupsWhereMandatory.Count
            If modifierGroupsWhereMandatory.Count > 0 Then

                For Each modifierGroup In modifierGroupsWhereMandatory
                    IdsOfMandatoryGroups.Add(modifierGroup.OptionalGroupId)
                    For Each orderDetailsItemModifier In orderDetailsItemModifiers
                        For Each modifier In modifierGroup.Modifiers
                            ' The Contains check counts each group once, even when several
                            ' selected modifiers belong to it, because Exit For only leaves the
                            ' innermost loop.
                            If orderDetailsItemModifier.ItemId = modifier.OptionalId AndAlso Not selectedModifierGroupIds.Contains(modifierGroup.OptionalGroupId) Then
                                checkedMandatoryGroups += 1
                                selectedModifierGroupIds.Add(modifierGroup.OptionalGroupId)
                                Exit For
                            End If
                        Next
                    Next
                Next
            End If

            ' The normal colours are restored first and unsatisfied mandatory groups are then
            ' painted white on red, so a group satisfied since the last check loses its red. The
            ' exclusive icon takes the swapped colours of the group.
            For Each OrderItem In RegularMenuItemModifierGroupsSelected
                For Each modifierGroup In modifierGroups
                    If OrderItem.OptionalGroupId = modifierGroup.OptionalGroupId Then
                        OrderItem.dnForeground = modifierGroup.dnForeground
                        OrderItem.ExclusiveIconForeground = modifierGroup.dnBackground
                        OrderItem.ExclusiveIconBackground = modifierGroup.dnForeground
                        OrderItem.dnBackground = modifierGroup.dnBackground
                    End If
                Next
                If Not selectedModifierGroupIds.Contains(OrderItem.OptionalGroupId) And OrderItem.Mandatory Then
                    OrderItem.dnForeground = "White"
                    OrderItem.dnBackground = "Red"
                End If
            Next

            ' With no mandatory groups both counts are zero, so the check passes.
            If checkedMandatoryGroups >= mandatoryGroupCounter Then
                Return True
            Else
                RequiredModifierMessageVisible = True
                Return False
            End If
        Catch ex As Exception
            ' An error counts as a pass, so an exception never traps the user on the modifier
            ' screen.
            WriteErrorLog(ex, "MandatoryModifierCheckCurrentItem")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Regular menu items open the modifier page and bar items open the bar gun modal. For any
    ''' other type only the quantity panel is hidden.
    ''' </summary>
    Private Sub ShowSelectedItemModifiers()
        Try
            If SelectedOrderItem.ItemType = eItemTypeId.RegularItemMenuItem Then
                ModifiersVisible = True
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.AsyncModifyModifiersPage})
            ElseIf SelectedOrderItem.ItemType = eItemTypeId.BarItem Then
                BarModifiersZoomVisible = True
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.AsyncBarGunModal})
            End If
            QuantityVisible = False
        Catch ex As Exception
            WriteErrorLog(ex, "ShowSelectedItemModifiers")
        End Try
    End Sub

    ''' <summary>
    ''' For each modifier in the group with the given id, removes at most one matching entry from
    ''' the selected item's modifiers, then recalculates totals. If no group has that id,
    ''' FirstOrDefault returns Nothing, the loop raises an exception, it is logged and totals are
    ''' not recalculated.
    ''' </summary>
    Private Sub RemoveExclusiveModifiersInGroup(id As Integer)
        Try
            Dim exclusiveModifierGroup As ModifierGroupsSelected = (From g As ModifierGroupsSelected In RegularMenuItemModifierGroupsSelected Where g.OptionalGroupId = id).FirstOrDefault
            For Each exclusiveModifier In exclusiveModifierGroup.Modifiers
                For Each selectedModifier In SelectedOrderItem.Modifiers
                    If selectedModifier.ItemId = exclusiveModifier.OptionalId Then
                        ' Leaving the loop right after Remove keeps the enumeration from
                        ' continuing over a collection that has just changed. It also means a
                        ' duplicated ItemId loses only one entry per group modifier.
                        SelectedOrderItem.Modifiers.Remove(selectedModifier)
                        Exit For
                    End If
                Next
            Next
            GetTotals(_CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            WriteErrorLog(ex, "RemoveExclusiveModifiersInGroup")
        End Try
    End Sub

#Region "Included Modifiers"


    ''' <summary>
    ''' Sums the units already selected from the group, weighting each by its InventoryAdjust, and
    ''' compares that sum plus qtyToAdd with the group's IngredientsIncluded. It returns the charge
    ''' for the part of qtyToAdd above the unused allowance, scaled down by modifierMultiplier.
    ''' </summary>
    Private Function ModifiersIncludedPrice(selectedOptionalGroupId As Integer, modifierPrice As Double, modifierMultiplier As Double, qtyToAdd As Double) As Double
        Try
            Dim includedQtyModifierSelected As Double = 0.0
            Dim includedQtyAllowed As Double
            Dim priceDifference As Double = 0.0
            Dim modifierPriceModified As Double = 0.0
            Dim inventoryAdjust As Double
            Dim modifierGroup As ModifierGroupsSelected = (From g As ModifierGroupsSelected In _RegularMenuItemModifierGroupsSelected Where g.OptionalGroupId = selectedOptionalGroupId).FirstOrDefault
            includedQtyAllowed = modifierGroup.IngredientsIncluded
            For Each modifier In modifierGroup.Modifiers
                For Each selectedModifier In SelectedOrderItem.Modifiers
                    If selectedModifier.ItemId = modifier.OptionalId Then
                        ' A null, zero or negative InventoryAdjust counts as one unit.
                        inventoryAdjust = If(selectedModifier.InventoryAdjust.GetValueOrDefault > 0, selectedModifier.InventoryAdjust.GetValueOrDefault, 1)
                        includedQtyModifierSelected += inventoryAdjust
                    End If
                Next
            Next
            ' Once the allowance would be exceeded, only the part of qtyToAdd above the unused
            ' allowance is charged. Example: with 2 included, 1 already selected, qtyToAdd 2 and
            ' price 1.50, the charge is 1.50, not 3.00.
            If (includedQtyModifierSelected + qtyToAdd) > includedQtyAllowed Then
                Dim temp As Double = includedQtyAllowed - includedQtyModifierSelected
                If temp > 0 Then
                    ' Since the allowance is exceeded here, temp is less than qtyToAdd, so this
                    ' charges for qtyToAdd - temp units.
                    priceDifference = modifierPrice * Math.Abs(temp - qtyToAdd)
                Else
                    ' With the allowance already used up, every added unit is charged. For
                    ' example, 2 included, 3 selected, qtyToAdd 1 and price 1.50 give 1.50.
                    priceDifference = modifierPrice * Math.Abs(qtyToAdd)
                End If
            Else
                ' Additions that stay within the allowance are free.
                priceDifference = 0
            End If
            ' For example, a difference of 3.00 with multiplier 2 gives 1.50. A zero multiplier
            ' leaves the difference undivided rather than dividing by zero.
            modifierPriceModified = If(modifierMultiplier <> 0, priceDifference / modifierMultiplier, priceDifference)
            Return modifierPriceModified
        Catch ex As Exception
            WriteErrorLog(ex, "ModifiersIncludedPrice")
            ' On error the plain modifierPrice is returned, with no allowance or multiplier
            ' applied.
            Return modifierPrice
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns whether the screen may close. When skipPopAsync is True no remove-page message is
    ''' sent, but ModifiersVisible is still cleared.
    ''' </summary>
    Public Function ModifierScreenHide(Optional skipPopAsync As Boolean = False) As Boolean
        Try
            If MandatoryModifierCheckCurrentItem() Then
                If Not skipPopAsync Then
                    WeakReferenceMessenger.Default.Send(New XamarinRemovePageMessage() With {.PageType = XamarinPageType.AsyncModifyModifiersPage})
                End If
                ModifiersVisible = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "ModifierScreenHide")
            ' An error reports the screen as closed even though ModifiersVisible may not have been
            ' cleared.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Pops the modifier pages one message at a time: two pops on a tablet and three otherwise. A
    ''' failed check leaves the pages open and shows a red snack bar.
    ''' </summary>
    Public Sub ModifierScreenUpXamarin(Optional isTablet As Boolean = False)
        Try
            If MandatoryModifierCheckCurrentItem() Then
                WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                If isTablet = False Then
                    WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                End If
            Else
                WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage() With {.Text = "Required modifiers not selected", .BackgroundColor = "red", .TextColor = "white"})
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "ModifierScreenUpXamarin")
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as ModifierScreenUpXamarin with one multi-pop message: a PopCount of 2 on a
    ''' tablet and 3 otherwise. The failure snack bar uses the same Xamarin message type.
    ''' </summary>
    Public Sub ModifierScreenUpMaui(Optional isTablet As Boolean = False)
        Try
            If MandatoryModifierCheckCurrentItem() Then
                Dim r As Integer
                If isTablet Then
                    r = 2
                Else
                    r = 3
                End If
                WeakReferenceMessenger.Default.Send(Of MauiPopAsyncMultiMessage)(New MauiPopAsyncMultiMessage() With {.PopCount = r})
            Else
                WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage() With {.Text = "Required modifiers not selected", .BackgroundColor = "red", .TextColor = "white"})
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "ModifierScreenUpMaui")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first selected modifier with the given ItemId and returns True, or returns False
    ''' when none matches, so callers can use it as a toggle. Returning immediately after Remove
    ''' ends the enumeration before the changed collection is read again. Totals are not
    ''' recalculated here.
    ''' </summary>
    Private Function ModifierExistsRemoved(id As Integer) As Boolean
        Try
            For Each modifier In SelectedOrderItem.Modifiers
                If modifier.ItemId = id Then
                    SelectedOrderItem.Modifiers.Remove(modifier)
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            WriteErrorLog(ex, "ModifierExistsRemoved")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Acts as a toggle: a level ends up selected only if its guid matches and it was not already
    ''' selected. Clicking the selected level therefore clears it, and clicking another level clears
    ''' all the rest.
    ''' </summary>
    Public Sub ModifierLevelButtonClicked(optionalLevelGuid As String)
        Try
            For Each modifierGroupSelected As ModifierGroupsSelected In _RegularMenuItemModifierGroupsSelected
                For Each modifierLevel In modifierGroupSelected.ModifierLevels
                    modifierLevel.IsSelected = modifierLevel.OptionalLevelGuid = optionalLevelGuid And modifierLevel.IsSelected = False
                    If modifierLevel.IsSelected Then
                        modifierLevel.dnButtonBackground = "Red"
                        modifierLevel.dnButtonForeground = "White"
                    Else
                        modifierLevel.dnButtonBackground = modifierLevel.OriginaldnButtonBackground
                        modifierLevel.dnButtonForeground = modifierLevel.OriginaldnButtonForeground
                    End If
                Next
            Next
            ' SelectedModifierLevels is updated with the same toggle rule and colours.
            For Each selectedLevel In SelectedModifierLevels
                selectedLevel.IsSelected = selectedLevel.OptionalLevelGuid = optionalLevelGuid And selectedLevel.IsSelected = False
                If selectedLevel.IsSelected Then
                    selectedLevel.dnButtonBackground = "Red"
                    selectedLevel.dnButtonForeground = "White"
                Else
                    selectedLevel.dnButtonBackground = selectedLevel.OriginaldnButtonBackground
                    selectedLevel.dnButtonForeground = selectedLevel.OriginaldnButtonForeground
                End If
            Next
        Catch ex As Exception
            WriteErrorLog(ex, "ModifierLevelButtonClicked")
        End Try
    End Sub

    ''' <summary>
    ''' Clears every level in the current groups back to unselected with its original colours.
    ''' SelectedModifierLevels is left unchanged.
    ''' </summary>
    Private Sub ResetModifierLevels()
        Try
            For Each modifierGroupSelected As ModifierGroupsSelected In RegularMenuItemModifierGroupsSelected
                For Each modifierLevel In modifierGroupSelected.ModifierLevels
                    modifierLevel.IsSelected = False
                    modifierLevel.dnButtonBackground = modifierLevel.OriginaldnButtonBackground
                    modifierLevel.dnButtonForeground = modifierLevel.OriginaldnButtonForeground
                Next
            Next
        Catch ex As Exception
            WriteErrorLog(ex, "ResetModifierLevels")
        End Try
    End Sub

    ''' <summary>
    ''' An item with TicketDetailsId 0 is removed directly. Any other item first opens the removal
    ''' reason page.
    ''' </summary>
    Private Sub RemoveItemClicked()
        Try
            If SelectedOrderItem.TicketDetailsId = 0 Then
                RemoveOrderItem()
            Else
                RemovedItemReasonsVisible = True
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.AsyncRemoveItemReasonPage})
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "RemoveItemClicked")
        End Try
    End Sub

    ''' <summary>
    ''' Puts the item back to RecallItem status and recalculates totals after the change, so they
    ''' include it again. It then swaps the undo and remove buttons back.
    ''' </summary>
    Private Sub RemoveItemUndoClicked()
        Try
            SelectedOrderItem.ItemStatusID = eItemStatusID.RecallItem
            GetTotals(CurrentOrderInfo, GuestCheckList)
            RemoveItemUndoButtonVisible = False
            RemoveItemButtonVisible = True
            QuantityVisible = False
        Catch ex As Exception
            WriteErrorLog(ex, "RemoveItemUndoClicked")
        End Try
    End Sub

End Class
End Namespace
