' Flattens the guest check into display rows and handles the order screen's smaller commands:
' renaming a guest, cancelling, opening the button editor, reordering an item and filling the bar
' menu for the selected category. FormatSimpleGuestCheck walks GuestCheckList and builds one
' header row per guest, followed by one multi-line text row per order item, then restores the
' selection. The seven EditButton handlers record the item type and id in _EditButtonItemType and
' _EditButtonItemId, then all call ShowButtonEditor. ReorderSelectedItem relies on DeepClone to
' copy SelectedOrderItem before giving it fresh keys. GetBarMenuSelected reads
' SelectedMenuCategoryId to choose both the bar buttons and the six upcharge slots.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Syncfusion.XForms.PopupLayout

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    REM Formats a display of all items and totals for submitting orders to the kitchen
    Public Sub FormatSimpleGuestCheck()
        ' The collection is replaced with a new instance rather than cleared, so every call
        ' rebuilds all rows from the current GuestCheckList.
        Try
            SimpleGuestCheck = New ObservableCollection(Of SimpleGuestCheckInfo)
            Dim itemText As String = String.Empty
            For Each guest In GuestCheckList
                ' Guest header rows carry the real guest id as text and are marked IsGuest, which
                ' sets them apart from the item rows added below.
                SimpleGuestCheck.Add(New SimpleGuestCheckInfo With {.GuestName = guest.GuestName, .IsGuest = True, .ForegroundColor = "DimGray", .GuestID = guest.GuestID.ToString})
                For Each item In guest.OrderItems
                    ' Quantities under 10 get two spaces and larger ones get one, so names line
                    ' up: Qty 3 gives "3  " and Qty 12 gives "12 ". Strings.Left returns the whole
                    ' name when it is shorter than itemNameLength.
                    itemText = item.Qty & If(item.Qty < 10, "  ", " ") & ExpandLine(Strings.Left(item.ItemName, itemNameLength), FormatCurrency(item.PriceTotal), 3)
                    ' Len returns 0 for Nothing, so items with no notes add no line.
                    If Len(item.ItemNotes) > 0 Then
                        itemText = itemText & Environment.NewLine & "   " & item.ItemNotes
                    End If
                    If item.ItemStatusID = LormeTia.Enums.eItemStatusID.HoldItem Then
                        itemText = itemText & Environment.NewLine & "   " & TT_HOLDITEM
                    End If
                    'LineItemDiscountAmount
                    If item.LineItemDiscountAmount > 0 Then
                        ' Each extra line starts with a newline and a three-space indent so it
                        ' sits under the item's name.
                        itemText = itemText & Environment.NewLine
                        itemText = itemText + ExpandLine("   " & TT_DISCOUNT, "-" & FormatCurrency(item.LineItemDiscountAmount), 0)
                    End If
                    'PretaxDiscounts
                    If item.PreTaxDiscountAmount > 0 Then
                        itemText = itemText & Environment.NewLine
                        itemText = itemText + ExpandLine("   " & item.PreTaxDiscountName, "-" & FormatCurrency(item.PreTaxDiscountAmount), 0)
                    End If
                    ' One newline goes before the modifiers, and one goes between modifiers only
                    ' while modifierCount is below the count. For two modifiers this gives
                    ' newline, first, newline, second, with no trailing newline.
                    If item.Modifiers.Count > 0 Then
                        itemText = itemText + Environment.NewLine
                    End If
                    Dim modifierCount As Integer = 0
                    For Each modifier In item.Modifiers
                        modifierCount = modifierCount + 1
                        ' Modifiers with a price of zero or less show an empty price column.
                        itemText = itemText & ExpandLine("   " & modifier.ItemName, If(modifier.PriceEach > 0, FormatCurrency(modifier.PriceEach), ""), 0)
                        If modifierCount < item.Modifiers.Count Then
                            itemText = itemText & Environment.NewLine
                        End If
                    Next
                    ' Item rows share the fixed GuestID "9999" and IsGuest False; OrderItemGuid is
                    ' the key used to match the selected item below.
                    Dim simpleInfo As New SimpleGuestCheckInfo With {
                        .IsGuest = False,
                        .GuestID = 9999.ToString,
                        .OrderItemDisplay = itemText,
                        .OrderItemGuid = item.OrderItemGuid,
                        .ItemStatusIconData = item.ItemStatusIconData,
                        .ForegroundColor = item.ForegroundColor
                    }

                    SimpleGuestCheck.Add(simpleInfo)
                Next
            Next
            ' The selected order item is located by guid among the rows just built.
            Dim matchedInfo = (From x In SimpleGuestCheck
                               Where x.OrderItemGuid = SelectedOrderItem.OrderItemGuid).FirstOrDefault()
            REM Set SelectedSimpleGuestCheckInfo to selected row information
            If matchedInfo IsNot Nothing Then
                SelectedSimpleGuestCheckInfo = matchedInfo
                ' The scroll message is sent only when the selected item is found; the fallback
                ' below selects the last row without sending it.
                WeakReferenceMessenger.Default.Send(New GuestCheckScrollToSelectedItemMessage())
            ElseIf SimpleGuestCheck.Count > 0 Then
                REM default to scroll to bottom if not selected item exists
                SelectedSimpleGuestCheckInfo = SimpleGuestCheck.LastOrDefault()
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so SimpleGuestCheck may be left holding only the
            ' rows built before the failure.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first guest whose id matches is renamed, and the new name is also copied onto each
    ''' of that guest's order items. If no guest matches, nothing changes.
    ''' </summary>
    Private Sub UpdateGuestName(message As UpdateGuestNameMessage)
        Try
            Dim guestId = message.GuestId
            Dim guestName = message.GuestName

            For Each item In GuestCheckList
                If item.GuestID = guestId Then
                    item.GuestName = guestName
                    For Each ticketDetail In item.OrderItems
                        ticketDetail.GuestName = guestName
                    Next
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The id argument is not used; the command is enabled only while the check holds at least one
    ''' order item.
    ''' </summary>
    Private Function SubmitButtonCommandCanExecute(id As String) As Boolean
        Try
            Return GuestCheckOrderItemsCount(GuestCheckList) > 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On Xamarin, a non-empty check shows the confirmation popup; an empty check closes order
    ''' entry right away.
    ''' </summary>
    Private Sub XamarinCancelClicked(popupLayout As SfPopupLayout)
        Try
            Dim orderCount As Integer = GuestCheckOrderItemsCount(GuestCheckList)
            If orderCount > 0 Then
                popupLayout.Show()
            Else
                WeakReferenceMessenger.Default.Send(New XamarinHideOrderEntryMessage())
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the user confirms in the popup, so it closes order entry without checking the
    ''' item count again.
    ''' </summary>
    Private Sub XamarinCancelConfirmationClicked()
        Try
            WeakReferenceMessenger.Default.Send(New XamarinHideOrderEntryMessage())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On MAUI, a non-empty check raises the CancelOrderVisible flag instead of a popup. An empty
    ''' check runs CancelButtonClicked before the hide message is sent.
    ''' </summary>
    Private Sub MauiCancelClicked()
        Try
            Dim orderCount As Integer = GuestCheckOrderItemsCount(GuestCheckList)
            If orderCount > 0 Then
                CancelOrderVisible = True
            Else
                CancelButtonClicked()
                WeakReferenceMessenger.Default.Send(New XamarinHideOrderEntryMessage())
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    REM User clicks edit button menu category event
    Private Sub EditButtonMenuCategoryButtonClicked(ItemId As Integer)
        Try
            ' Each EditButton handler sets the type and id pair together and then calls
            ' ShowButtonEditor, so both fields describe the button being edited when the editor is
            ' shown.
            _EditButtonItemType = eItemTypeId.MenuCategories
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button item event
    Private Sub EditButtonBarItemButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.BarMenuItems
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button modifier event
    Private Sub EditButtonBarModifierButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.BarItemModifiers
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button modifier level event
    Private Sub EditButtonBarModifierLevelButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.BarModifierLevels
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button item event
    Private Sub EditButtonRegularItemButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.ItemSales
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button modifier event
    Private Sub EditButtonRegularModifierButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.ItemSalesModifiers
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button modifier level event
    Private Sub EditButtonRegularModifierLevelButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.ItemSalesModifierLevels
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    REM User clicks edit button modifier group event
    Private Sub EditButtonRegularModifierGroupButtonClicked(ItemId As Integer)
        Try
            _EditButtonItemType = eItemTypeId.ItemSalesModifierGroups
            _EditButtonItemId = ItemId
            ShowButtonEditor()
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    Private Sub ShowButtonEditor()
        Try
            ' The ShowEditor message is sent before EditButtonVisible is set; an exception in Send
            ' leaves the flag unchanged.
            WeakReferenceMessenger.Default.Send(New MessengerButtonSettings With {.MessageType = eMessengerButtonSettings.ShowEditor})
            EditButtonVisible = True
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    Public Sub HideButtonEditor()
        Try
            EditButtonVisible = False
        Catch Ex As Exception
            ErrorLog.WriteErrorLog(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the object by serializing it to JSON and back with Newtonsoft, so only members that
    ''' survive serialization are carried over. On an exception the error is logged and the function
    ''' returns the default of T, which is Nothing for reference types.
    ''' </summary>
    Public Function DeepClone(Of T)(instance As T) As T
        Try
            Return JsonConvert.DeserializeObject(Of T)(JsonConvert.SerializeObject(instance))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#Disable Warning IDE0060 ' Remove unused parameter
    Private Sub ReorderSelectedItem()
#Enable Warning IDE0060 ' Remove unused parameter
        Try
            ' Cloning keeps SelectedOrderItem and its modifiers untouched while the copy gets new
            ' keys and statuses.
            Dim orderItem = DeepClone(SelectedOrderItem)
            With orderItem
                REM Generate the new unique guid keys for the TicketDetail record
                .OrderItemGuid = Guid.NewGuid.ToString()
                .ParentItemGuid = .OrderItemGuid
                .BoundItem = .OrderItemGuid
                .ItemStatusID = LormeTia.Enums.eItemStatusID.NewItem
                .ItemNameDisplay = orderItem.ItemNameDisplay
                REM Use a default value for ForeGround color reset
                .ItemStatusIconFill = AppTheme.AppThemeDark
                .ForegroundColor = .ItemStatusIconFill
                ' TicketDetailsId is reset to 0 together with the NewItem status.
                .TicketDetailsId = 0
                ' Each modifier gets its own new guid, but its ParentItemGuid and BoundItem point
                ' to the clone's new guid, which binds the modifiers to the copy rather than to
                ' the original.
                For Each modifier In .Modifiers
                    modifier.OrderItemGuid = Guid.NewGuid.ToString()
                    modifier.ParentItemGuid = .OrderItemGuid
                    modifier.BoundItem = .OrderItemGuid
                    modifier.ItemStatusID = LormeTia.Enums.eItemStatusID.NewItem
                    modifier.ItemNameDisplay = modifier.ItemNameDisplay
                    modifier.ItemStatusIconFill = AppTheme.AppThemeDark
                    modifier.ForegroundColor = modifier.ItemStatusIconFill
                    modifier.TicketDetailsId = 0
                Next
            End With

            REM Add the new clone to the guest order item list
            For Each guest In GuestCheckList
                ' The copy goes to the guest matching CurrentOrderInfo.CurrentGuestId. If no guest
                ' matches, it is dropped, but totals are still recomputed.
                Dim currentGuestId As Integer = guest.GuestID
                If currentGuestId = CurrentOrderInfo.CurrentGuestId Then
                    orderItem.GuestId = guest.GuestID
                    guest.OrderItems.Add(orderItem)
                    Exit For
                End If
            Next
            REM Get totals
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub GetBarMenuSelected()
        Try
            ' A limit of 0 means no practical cap: 0 becomes 10000, while a limit of 24 stays 24.
            Dim MenuItemButtons As Integer = If(menuItemButtonsLimit = 0, 10000, menuItemButtonsLimit)

            ' The time-range filter runs before Take, so the cap counts only in-range items.
            Dim BarMenu = (From x In barMenuItems
                           Where x.MenuCategoryId.HasValue AndAlso x.MenuCategoryId.Value = SelectedMenuCategoryId AndAlso MiscUtilities.IsInTimeRange(x.TimeSpanOn, x.TimeSpanOff) = True
                           ).Take(MenuItemButtons)

            Dim BarMenuItemList As New List(Of BarMenu)
            ' The query is deferred, so the category, time-range and Take filters run as this loop
            ' enumerates it.
            For Each BarMenuItem In BarMenu
                If MiscUtilities.IsInTimeRange(BarMenuItem.TimeSpanOn, BarMenuItem.TimeSpanOff) = True Then
                    If DisplayPriceOnMenuItemButtons Then
                        ' A missing price becomes 0 through GetValueOrDefault and is formatted as
                        ' a zero currency amount.
                        BarMenuItem.PriceDisplay = FormatCurrency(BarMenuItem.Price.GetValueOrDefault())
                    Else
                        BarMenuItem.PriceDisplay = ""
                    End If
                    BarMenuItemList.Add(BarMenuItem)
                End If
            Next
            ' The property gets a new queue holding the filtered items in query order.
            BarMenuSelected = New ConcurrentQueue(Of BarMenu)(BarMenuItemList)

            REM Get menu category to write upcharge info
            Dim UpchargeExists As Boolean = False
            ' If no category has the selected id, MenuCategory is Nothing, and reading its
            ' upcharge flags throws. The catch logs the error, and all upcharge properties keep
            ' their previous values.
            Dim MenuCategory = (From x In MenuCategories
                                Where x.MenuCategoryId = SelectedMenuCategoryId
                                ).FirstOrDefault()

            ' Each of the six slots works the same way: when enabled, its description is shown and
            ' the slot becomes visible. When disabled, only visibility is turned off and the old
            ' text stays.
            If MenuCategory.Upcharge1 = True Then
                Upcharge1Text = MenuCategory.Upcharge1Desc
                Upcharge1Visible = True
                UpchargeExists = True
            Else
                Upcharge1Visible = False
            End If
            If MenuCategory.Upcharge2 = True Then
                Upcharge2Text = MenuCategory.Upcharge2Desc
                Upcharge2Visible = True
                UpchargeExists = True
            Else
                Upcharge2Visible = False
            End If
            If MenuCategory.Upcharge3 = True Then
                Upcharge3Text = MenuCategory.Upcharge3Desc
                Upcharge3Visible = True
                UpchargeExists = True
            Else
                Upcharge3Visible = False
            End If
            If MenuCategory.Upcharge4 = True Then
                Upcharge4Text = MenuCategory.Upcharge4Desc
                Upcharge4Visible = True
                UpchargeExists = True
            Else
                Upcharge4Visible = False
            End If
            If MenuCategory.Upcharge5 = True Then
                Upcharge5Text = MenuCategory.Upcharge5Desc
                Upcharge5Visible = True
                UpchargeExists = True
            Else
                Upcharge5Visible = False
            End If
            If MenuCategory.Upcharge6 = True Then
                Upcharge6Text = MenuCategory.Upcharge6Desc
                Upcharge6Visible = True
                UpchargeExists = True
            Else
                Upcharge6Visible = False
            End If
            ' The upcharge row is shown when at least one of the six slots is enabled.
            UpchargeRowVisible = UpchargeExists

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
End Namespace
