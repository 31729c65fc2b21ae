' Handles bar-menu work in the order entry screen: stock checks before an order is sent, price
' rule lookup for a bar item, and adding bar modifiers to the selected order line.
' VerifyRemainingQuantities refreshes MenuItemCounters from the server, compares them with every
' menu item line on every guest check, and only when all fit does it decrement the server
' counters. AddBarModifier builds a TicketDetail from the first selected bar prep plus the chosen
' modifier, attaches it to SelectedOrderItem and recomputes totals. GetBarModifiers fills
' BarModifiersSelected, which sets which modifiers can be pressed next.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Returns True when the order may go ahead, and False when at least one line asks for more
    ''' than its counter allows. When it returns False, it fills GenericErrorDescription with each
    ''' such line and sets GenericErrorVisible.
    ''' </summary>
    Private Async Function VerifyRemainingQuantities() As Task(Of Boolean)
        Try
            Dim blnCanOrder = True

            ' With counters off, nothing is checked and no counter is decremented.
            If (MenuItemCountersEnabled = False) Then
                Return blnCanOrder
            End If
            GenericErrorDescription = TT_INSUFFICIENTQUANTITY & Environment.NewLine & Environment.NewLine
            GenericErrorTitle = TT_SUBMITORDERERROR

            ' this step ensures the menuItemCounters are not out of sync with the DB
            Await GetMenuItemCounters()

            For Each gc In GuestCheckList
                For Each order In gc.OrderItems.Where(Function(x) x.ItemType = eItemTypeId.MenuItem)
                    ' A counter's CurrentQuantity is the amount still available. Items with no
                    ' counter get -1, e.g. Qty 5 > -1, but the -1 check below skips them, so they
                    ' are never limited.
                    Dim lastOrderedQuantity = CInt(MenuItemCounters.Where(Function(x) x.ItemId = order.ItemId).Select(Function(x) x.CurrentQuantity).DefaultIfEmpty(-1).FirstOrDefault)
                    ' is #ordered > #available.
                    If order.Qty > lastOrderedQuantity Then
                        ' Each line is checked alone, not summed across checks: with 3 available
                        ' and two lines of 2 each, both pass.
                        If lastOrderedQuantity <> -1 Then
                            GenericErrorDescription &= TT_ITEMNAME & ": " & order.ItemName & Environment.NewLine
                            GenericErrorDescription &= TT_AVAILABLE & ": " & lastOrderedQuantity & Environment.NewLine & Environment.NewLine
                            GenericErrorVisible = True
                            blnCanOrder = False
                        End If

                    End If
                Next
            Next
            ' Stops before any counter is updated, so a rejected order changes no server quantity.
            If blnCanOrder = False Then Return blnCanOrder

            For Each gc In GuestCheckList
                For Each order In gc.OrderItems.Where(Function(x) x.ItemType = eItemTypeId.MenuItem)
                    ' Each line is sent on its own, one awaited call at a time, with the line's
                    ' ItemId and Qty.
                    Await HttpClient.UpdateMenuItemCounterCurrentQuantity(order.ItemId, order.Qty)
                Next
            Next

            Return blnCanOrder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any exception lets the order through rather than blocking it.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the price rule the server picks for this bar item under the current order,
    ''' or 0 when there is none or the call fails.
    ''' </summary>
    Private Async Function GetBarItemActivePriceRuleId(item As BarMenu) As Task(Of Integer)
        Try
            Dim barItemPriceRules = (From x In Dataservice.PriceRules Where x.ItemId = item.BarItemId).ToList

            ' Items with no cached rules skip the server call.
            If barItemPriceRules.Count = 0 Then
                Return 0
            End If

            Dim priceRuleRequest As New PriceRuleDTO
            With priceRuleRequest
                .CustomerTypeId = CurrentOrderInfo.Customer.CustomerTypeId
                ' Nullable loyalty card and order type are sent as 0 when unset.
                .LoyaltyCardId = CurrentOrderInfo.LoyaltyCardId.GetValueOrDefault
                .OrderTotal = CurrentOrderInfo.OrderTotal
                .OrderTypeId = CurrentOrderInfo.OrderTypeId.GetValueOrDefault
                .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId
                .PriceRules = barItemPriceRules
                .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId

            End With
            Return Await HttpClient.GetActivePriceRuleId(priceRuleRequest)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Adds the bar modifier with this id as a child line of SelectedOrderItem, prefixed with the
    ''' first selected bar prep. The id must be in barModifiers, and an order line must be selected;
    ''' otherwise the exception is logged and nothing is added.
    ''' </summary>
    Public Async Function AddBarModifier(barOptionalId As Integer) As Task
        Try
            Dim itemQuantity As Double = 0
            Dim oModifiers As String = String.Empty
            Dim pModifiers As String = String.Empty
            Dim barmodifier As New BarOptional
            Dim orderItem As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString}
            ' When this returns True, no new line is made: the prep selection is still cleared and
            ' totals are refreshed.
            If ModifierExistsRemoved(barOptionalId) = True Then
                If BarPrepSelected IsNot Nothing Then
                    Try
                        For Each bp In _BarPrepSelected
                            bp.IsSelected = False
                            bp.dnButtonBackground = bp.OriginaldnButtonBackground
                            bp.dnButtonForeground = bp.OriginaldnButtonForeground
                        Next
                        OnPropertyChanged("BarPrepSelected")
                    Catch ex As Exception
                    End Try
                End If
                GetTotals(CurrentOrderInfo, GuestCheckList)
                SetGuestCheckSelectedItemIndex()
                Return
            End If
            Try
                If BarPrepSelected IsNot Nothing Then
                    For Each bp In _BarPrepSelected
                        If bp.IsSelected = True Then
                            Dim intPrepId = bp.BarPrepId
                            oModifiers &= bp.BarPrepName & " "
                            pModifiers &= bp.PrepText & " "
                            ' Only the first selected prep is used. Its name and prep text, each
                            ' with a trailing space, become prefixes.
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            For Each barmod In barModifiers
                If barmod.BarOptionalId = barOptionalId Then
                    Exit For
                End If
            Next
            itemQuantity = SelectedOrderItem.Qty.Value
            orderItem = New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark}
            With orderItem
                barmodifier = barModifiers.Where(Function(x) x.BarOptionalId = barOptionalId).FirstOrDefault
                .UserId = CurrentUser.UserId
                .CompUserId = 0
                .VoidUserId = 0
                .LineDiscountUserId = 0
                .PriceChangeUserId = 0
                .ItemId = barmodifier.BarOptionalId
                .ItemStatusID = eItemStatusID.NewItem
                .ItemType = eItemTypeId.BarModItem
                ' For example, prep "Double " with modifier "Lime" gives "Double Lime".
                .ItemName = oModifiers & barmodifier.BarOptionalName
                .PriceEach = FormatNumber(barmodifier.Price.GetValueOrDefault, 2)
                ' The modifier follows the parent's quantity: with Qty 2 and a price of 1.50, the
                ' total is 3.00.
                .PriceTotal = FormatNumber((itemQuantity * .PriceEach), 2)
                .OriginalPrice = .PriceEach
                .PrepText = pModifiers & barmodifier.PrepText.ToString
                .PreptextLanguage2 = pModifiers & barmodifier.PrepTextLanguage2
                ' Sharing the parent's OrderItemGuid ties the modifier to that order line.
                .OrderItemGuid = SelectedOrderItem.OrderItemGuid
                .InventoryAdjust = 1
                .RevenueCenterId = barmodifier.RevenueCenterId
                ' When over the tab limit, it returns before the snackbar, the add, the prep reset
                ' and the totals.
                If BarTabIsOverLimit(barmodifier.Price.GetValueOrDefault, eItemTypeId.BarModItem, barOptionalId) = True Then
                    Return
                End If
                'send display info
                PoleDisplayOutput(.ItemName, FormatCurrency(.PriceEach), False)
            End With
            WeakReferenceMessenger.Default.Send(
            New XamarinSnackBarMessage With {
                .Text = orderItem.ItemName & " " & TT_ADDEDTOORDER,
                .TextColor = "white",
                .BackgroundColor = "darkgreen"
            })


            ' Totals are recomputed only after the modifier is in the parent's Modifiers list.
            SelectedOrderItem.Modifiers.Add(orderItem)

            ' the selected barprep indicators reset since the barprep is now used
            If BarPrepSelected IsNot Nothing Then
                Try
                    For Each bp In BarPrepSelected
                        bp.IsSelected = False
                        bp.dnButtonBackground = bp.OriginaldnButtonBackground
                        bp.dnButtonForeground = bp.OriginaldnButtonForeground
                    Next
                    OnPropertyChanged("BarPrepSelected")
                Catch ex As Exception
                End Try
            End If
            GetTotals(CurrentOrderInfo, GuestCheckList)
            SetGuestCheckSelectedItemIndex()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Puts into BarModifiersSelected the bar modifiers that apply to the bar item's category (all
    ''' categories or one of its five), so the modifier buttons show for it. With addItem True the
    ''' item is first added to the order, which selects it for the modifiers pressed next.
    ''' </summary>
    Public Async Function GetBarModifiers(barItemId As Integer, addItem As Boolean) As Task
        Try
            ' The item is added before the list is built, so the modifiers pressed next apply to
            ' the new line.
            If addItem Then Await AddBarMenuItem(barItemId)
            Dim barItem = barMenuItems?.FirstOrDefault(Function(x) x.BarItemId = barItemId)
            ' When the item or the modifier list is missing, BarModifiersSelected keeps its old
            ' contents.
            If barItem Is Nothing OrElse barModifiers Is Nothing Then Return
            Dim catId = barItem.MenuCategoryId
            ' For a category of 7, a modifier whose Category3 is 7 is included. AllCategories
            ' Nothing counts as False.
            BarModifiersSelected = New System.Collections.Concurrent.ConcurrentQueue(Of BarOptional)(
                barModifiers.Where(Function(m) m.AllCategories.GetValueOrDefault OrElse
                                       m.Category1 = catId OrElse m.Category2 = catId OrElse m.Category3 = catId OrElse
                                       m.Category4 = catId OrElse m.Category5 = catId))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetBarModifiers))
        End Try
    End Function

End Class
End Namespace
