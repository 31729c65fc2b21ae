' Recomputes combo discounts for an order by first stripping every existing combo discount line
' from the guest checks, then matching the active combos against the ordered items. A combo has up
' to five menu-category slots, where 0 marks an unused slot. Each unit of a qualifying item fills
' one unfilled slot, in the order guest checks and lines are scanned. Once all slots are filled,
' the combo's saving is the summed regular prices minus the combo price. Matches are held in a
' temporary list and only turned into discount lines after every combo has been scanned. The
' routine reads and changes the view model's shared combos and GuestCheckList state, and any
' exception is logged instead of being raised.
Imports LormeTia
Imports HttpClientAPI
Imports System.Collections.ObjectModel
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports LormeTia.Enums

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Combos"

    ''' <summary>
    ''' Stale combo discount lines are removed before matching starts, so calling this again after
    ''' an order change replaces the previous discounts instead of adding to them.
    ''' </summary>
    Private Sub CalculateCombos(ByRef oi As Ticket)
        Try
            Dim found1 As Boolean = False
            Dim found2 As Boolean = False
            Dim found3 As Boolean = False
            Dim found4 As Boolean = False
            Dim found5 As Boolean = False
            ' Running total of the regular prices of the units claimed so far by the combo
            ' instance being built; it is reset whenever an instance completes or the next combo
            ' starts.
            Dim discAmt As Double = 0

            ' Completed matches are collected here rather than inserted at once, so new discount
            ' lines never appear in GuestCheckList while it is being scanned.
            Dim tmp As New ObservableCollection(Of tmpCombo)

            'no combos , get out
            If combos.Count = 0 Then Exit Sub

            'remove any combo items from array before we add discounts
            Dim k As Integer = 1
            ' Each pass removes at most one combo discount line, and passes repeat until one
            ' finds no such line left.
            Do While k <= 1
                ' The removal runs only when at least one combo is defined, because the early exit
                ' above comes first; with no combos, existing discount lines are left in place.
                For Each g In GuestCheckList
                    For Each td In g.OrderItems
                        If td.ItemType = eItemTypeId.comboDiscount Then
                            ' Leaving both loops right after the removal means neither enumeration
                            ' carries on over a collection that has just changed.
                            g.OrderItems.Remove(td)
                            If g.OrderItems.Count = 0 Then
                                ' A guest check emptied by the removal is dropped entirely, so
                                ' checks that held only discount lines vanish.
                                GuestCheckList.Remove(g)
                            End If
                            k = 0
                            GoTo NextCombo
                        End If
                    Next
                Next
NextCombo:
                ' After a removal k was set to 0, so this brings it back to 1 and the scan
                ' repeats; a pass with no removal takes k from 1 to 2 and ends the loop.
                k += 1
            Loop

            ' Raised so the bound display drops the removed discount lines before the new ones are
            ' added.
            OnPropertyChanged("GuestCheckList") 'make sure combos removed from display

            'zero out any ComboQty in ticket detail
            For Each c In combos
                ' Resetting ComboQty makes each line's full Qty available again, since the
                ' `td.ComboQty < td.Qty` test below limits how much of a line can be used; running
                ' the reset once per combo gives the same result as running it once.
                For Each g In GuestCheckList
                    For Each td In g.OrderItems
                        td.ComboQty = 0
                    Next
                Next
            Next


            ' Holds the OrderItemGuid of each line that has given a unit to the combo instance in
            ' progress.
            Dim currentGuids As New ObservableCollection(Of String)


            For Each c In combos
                ' A combo applies only when it is not disabled, the current time is inside its
                ' on/off window, and today's date is not past its expiry date. Both dates are cut
                ' to short-date form, so a combo expiring today at 09:00 still applies at 17:00
                ' that day.
                If c.Disable <> True AndAlso MiscUtilities.IsInTimeRange(c.TimeSpanOn, c.TimeSpanOff) AndAlso CType(Microsoft.VisualBasic.Strings.FormatDateTime(Microsoft.VisualBasic.DateAndTime.Now, Microsoft.VisualBasic.DateFormat.ShortDate), Date) <= CType(Microsoft.VisualBasic.Strings.FormatDateTime(c.Expires, Microsoft.VisualBasic.DateFormat.ShortDate), Date) Then

                    ' An unused slot (category 0) counts as already filled. For example, with
                    ' Category1 = 5, Category2 = 8 and the rest 0, only one unit from category 5
                    ' and one from category 8 are needed.
                    found1 = (c.Category1 = 0)
                    found2 = (c.Category2 = 0)
                    found3 = (c.Category3 = 0)
                    found4 = (c.Category4 = 0)
                    found5 = (c.Category5 = 0)
                    discAmt = 0
                    ' Filled slots and the running total are not reset between guest checks, so
                    ' units from different checks on the same ticket can together complete one
                    ' combo.
                    currentGuids.Clear()

                    For Each g In GuestCheckList
                        ' Each guest check's lines are walked ten times in a row before the next
                        ' check is taken up.
                        For j = 1 To 10
                            For Each td In g.OrderItems
                                ' tmpComboQty counts the units this line has given during the
                                ' current walk and is passed to TestCurrentGuid along with the
                                ' GUIDs already claimed.
                                td.tmpComboQty = 0
                                ' The body runs once per unit of quantity, so a line with Qty 2
                                ' can fill two slots; a Qty below 1 never enters the loop.
                                For i As Double? = 1 To td.Qty Step 1

                                    ' Only live, regular, non-excluded item lines with unused
                                    ' quantity can fill a slot, and a slot accepts a unit only
                                    ' while it is still empty; the next four blocks apply the same
                                    ' test to slots 2 to 5.
                                    If td.ItemStatusID <> eItemStatusID.RemoveItem AndAlso
                                    td.ItemType = eItemTypeId.item AndAlso
                                    TestCurrentGuid(currentGuids, td.OrderItemGuid, td.tmpComboQty) AndAlso
                                    td.ComboQty < td.Qty AndAlso
                                    Not td.ExcludeFromCombos AndAlso
                                    (td.MenuCategoryId = c.Category1 AndAlso found1 = False) Then
                                        found1 = True
                                        currentGuids.Add(td.OrderItemGuid)
                                        td.tmpComboQty += 1
                                        ' PriceEach is added once per unit claimed, so the total
                                        ' is built from regular unit prices.
                                        discAmt += td.PriceEach


                                        ' Completion is checked after every slot fill because
                                        ' whichever slot is filled last finishes the instance.
                                        If found1 = True AndAlso found2 = True AndAlso found3 = True AndAlso found4 = True AndAlso found5 = True Then
                                            Dim combo As New tmpCombo
                                            combo.Name = c.Description
                                            ' Positive when the combo is cheaper. For example,
                                            ' 6.00 + 2.50 + 1.50 = 10.00 against a combo price of
                                            ' 8.00 gives an Amount of 2.00; a combo price above
                                            ' the summed prices gives a negative Amount.
                                            combo.Amount = discAmt - c.Price
                                            combo.CurrentGuids = currentGuids
                                            ' UpdateOrderItemComboQty is given the lines that
                                            ' formed this instance before the GUID list is cleared
                                            ' for the next one.
                                            UpdateOrderItemComboQty(currentGuids)
                                            currentGuids.Clear()
                                            tmp.Add(combo)
                                            ' Slots are reopened so the same combo can match again
                                            ' with the remaining units; one combo definition can
                                            ' therefore apply several times to a ticket.
                                            found1 = If(c.Category1 = 0, True, False)
                                            found2 = If(c.Category2 = 0, True, False)
                                            found3 = If(c.Category3 = 0, True, False)
                                            found4 = If(c.Category4 = 0, True, False)
                                            found5 = If(c.Category5 = 0, True, False)
                                            discAmt = 0
                                        End If
                                    End If

                                    ' Same rule for the second slot; a unit that was rejected by
                                    ' the first slot can still be taken here during the same unit
                                    ' pass.
                                    If td.ItemStatusID <> eItemStatusID.RemoveItem AndAlso
                                    td.ItemType = eItemTypeId.item AndAlso
                                    TestCurrentGuid(currentGuids, td.OrderItemGuid, td.tmpComboQty) AndAlso
                                    td.ComboQty < td.Qty AndAlso
                                    Not td.ExcludeFromCombos AndAlso
                                    (td.MenuCategoryId = c.Category2 AndAlso found2 = False) Then
                                        found2 = True
                                        currentGuids.Add(td.OrderItemGuid)
                                        td.tmpComboQty += 1
                                        discAmt += td.PriceEach


                                        If found1 = True AndAlso found2 = True AndAlso found3 = True AndAlso found4 = True AndAlso found5 = True Then
                                            Dim combo As New tmpCombo
                                            combo.Name = c.Description
                                            combo.Amount = discAmt - c.Price
                                            combo.CurrentGuids = currentGuids
                                            UpdateOrderItemComboQty(currentGuids)
                                            currentGuids.Clear()
                                            tmp.Add(combo)
                                            found1 = If(c.Category1 = 0, True, False)
                                            found2 = If(c.Category2 = 0, True, False)
                                            found3 = If(c.Category3 = 0, True, False)
                                            found4 = If(c.Category4 = 0, True, False)
                                            found5 = If(c.Category5 = 0, True, False)
                                            discAmt = 0
                                        End If
                                    End If

                                    ' Same rule for the third slot.
                                    If td.ItemStatusID <> eItemStatusID.RemoveItem AndAlso
                                    td.ItemType = eItemTypeId.item AndAlso
                                    TestCurrentGuid(currentGuids, td.OrderItemGuid, td.tmpComboQty) AndAlso
                                    td.ComboQty < td.Qty AndAlso
                                    Not td.ExcludeFromCombos AndAlso
                                    (td.MenuCategoryId = c.Category3 AndAlso found3 = False) Then
                                        found3 = True
                                        currentGuids.Add(td.OrderItemGuid)
                                        td.tmpComboQty += 1
                                        discAmt += td.PriceEach


                                        If found1 = True AndAlso found2 = True AndAlso found3 = True AndAlso found4 = True AndAlso found5 = True Then
                                            Dim combo As New tmpCombo
                                            combo.Name = c.Description
                                            combo.Amount = discAmt - c.Price
                                            combo.CurrentGuids = currentGuids
                                            UpdateOrderItemComboQty(currentGuids)
                                            currentGuids.Clear()
                                            tmp.Add(combo)
                                            found1 = If(c.Category1 = 0, True, False)
                                            found2 = If(c.Category2 = 0, True, False)
                                            found3 = If(c.Category3 = 0, True, False)
                                            found4 = If(c.Category4 = 0, True, False)
                                            found5 = If(c.Category5 = 0, True, False)
                                            discAmt = 0
                                        End If
                                    End If

                                    ' Same rule for the fourth slot.
                                    If td.ItemStatusID <> eItemStatusID.RemoveItem AndAlso
                                    td.ItemType = eItemTypeId.item AndAlso
                                    TestCurrentGuid(currentGuids, td.OrderItemGuid, td.tmpComboQty) AndAlso
                                    td.ComboQty < td.Qty AndAlso
                                    Not td.ExcludeFromCombos AndAlso
                                    (td.MenuCategoryId = c.Category4 AndAlso found4 = False) Then
                                        found4 = True
                                        currentGuids.Add(td.OrderItemGuid)
                                        td.tmpComboQty += 1
                                        discAmt += td.PriceEach


                                        If found1 = True AndAlso found2 = True AndAlso found3 = True AndAlso found4 = True AndAlso found5 = True Then
                                            Dim combo As New tmpCombo
                                            combo.Name = c.Description
                                            combo.Amount = discAmt - c.Price
                                            combo.CurrentGuids = currentGuids
                                            UpdateOrderItemComboQty(currentGuids)
                                            currentGuids.Clear()
                                            tmp.Add(combo)
                                            found1 = If(c.Category1 = 0, True, False)
                                            found2 = If(c.Category2 = 0, True, False)
                                            found3 = If(c.Category3 = 0, True, False)
                                            found4 = If(c.Category4 = 0, True, False)
                                            found5 = If(c.Category5 = 0, True, False)
                                            discAmt = 0
                                        End If
                                    End If

                                    ' Same rule for the fifth slot; any instance still incomplete
                                    ' when the combo's scan ends is dropped, because the flags and
                                    ' total are reset for the next combo.
                                    If td.ItemStatusID <> eItemStatusID.RemoveItem AndAlso
                                    td.ItemType = eItemTypeId.item AndAlso
                                    TestCurrentGuid(currentGuids, td.OrderItemGuid, td.tmpComboQty) AndAlso
                                    td.ComboQty < td.Qty AndAlso
                                    Not td.ExcludeFromCombos AndAlso
                                    (td.MenuCategoryId = c.Category5 AndAlso found5 = False) Then
                                        found5 = True
                                        currentGuids.Add(td.OrderItemGuid)
                                        td.tmpComboQty += 1
                                        discAmt += td.PriceEach


                                        If found1 = True AndAlso found2 = True AndAlso found3 = True AndAlso found4 = True AndAlso found5 = True Then
                                            Dim combo As New tmpCombo
                                            combo.Name = c.Description
                                            combo.Amount = discAmt - c.Price
                                            combo.CurrentGuids = currentGuids
                                            UpdateOrderItemComboQty(currentGuids)
                                            currentGuids.Clear()
                                            tmp.Add(combo)
                                            found1 = If(c.Category1 = 0, True, False)
                                            found2 = If(c.Category2 = 0, True, False)
                                            found3 = If(c.Category3 = 0, True, False)
                                            found4 = If(c.Category4 = 0, True, False)
                                            found5 = If(c.Category5 = 0, True, False)
                                            discAmt = 0
                                        End If
                                    End If

                                Next
                            Next
                        Next
                    Next


                End If
            Next

            ' Each completed instance gets its own discount line, so two matches of one combo
            ' produce two separate lines.
            For Each c In tmp
                InsertComboDiscount(c.Name, c.Amount)
            Next

            tmp = Nothing

        Catch ex As Exception
            ' The error is logged and not raised, so any discount lines already removed or
            ' inserted before the failure stay as they are.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


#End Region

End Class
End Namespace
