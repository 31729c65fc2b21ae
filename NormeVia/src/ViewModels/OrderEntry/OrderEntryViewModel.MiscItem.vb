' Adds a free-text "misc" line to the order, either as a new item for the current guest or as a
' modifier under an existing item. The mobile entry point validates the name and keeps the tax
' rate within 1 to 5. It then passes the guid of SelectedOrderItem, so that guid decides which of
' the two paths AddMiscItem takes. Creating a new item also replaces SelectedOrderItem and sets
' its guid to the new line's guid, so the next misc entry attaches to that line. Totals are
' recalculated after either path.
Imports LormeTia
Imports CommunityToolkit.Mvvm.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports SettingsHelpers

Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        Private Async Function AddMiscItemMobile() As Task
            Try
                ' A name made only of spaces counts as empty, and the user gets an alert instead
                ' of a new item.
                If Len(Trim(MiscItem.ItemName)) = 0 Then
                    WeakReferenceMessenger.Default.Send(New DisplayAlert() With {
                   .Button = TT_OK,
                   .Title = TT_ERROR,
                   .Message = TT_ENTERTHEITEMNAME
               })

                Else
                    ' Any tax rate outside 1 to 5 is forced to 5. For example, 0 and 7 both become
                    ' 5.
                    If (MiscItem.TaxRateId < 1 OrElse MiscItem.TaxRateId > 5) Then MiscItem.TaxRateId = 5
                    Await AddMiscItem(MiscItem.ItemName, MiscItem.Price, MiscItem.TaxRateId, MiscItemPrepPrinters, SelectedOrderItem.OrderItemGuid)

                    MiscVisible = False
                    ' The misc panel is hidden and the page is popped only after the item has been
                    ' added.
                    WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())

                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {
                   .Text = $"{MiscItem.ItemName} {TT_ADDEDTOORDER}",
                   .TextColor = "white",
                   .BackgroundColor = "darkgreen"
               })
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Public Async Function AddMiscItem(itemName As String, price As Double, taxRateId As Integer, prepPrinters As String, itemGuid As String) As Task
            Try
                ' In VB, a guid of Nothing also equals String.Empty here. A new top-level item is
                ' created only when there is no target guid and misc-modifier mode is off.
                If itemGuid = String.Empty And Not IsMiscModifier Then
                    ' we are adding a new item that is not a modifier

                    SelectedOrderItem = New TicketDetail()
                    ' The line starts with quantity 1, no comp, void, discount or price-change
                    ' users, and the given price as its total, unit and original price.
                    Dim guestCheckFound As Boolean = False
                    Dim newOrderItem = New TicketDetail() With {
                        .ItemNameLength = Me.itemNameLength,
                        .AppThemeDark = Me.Dataservice.AppTheme.AppThemeDark.ToString()
                    }
                    newOrderItem.Qty = 1
                    newOrderItem.UserId = CurrentUser.UserId
                    newOrderItem.CompUserId = 0
                    newOrderItem.VoidUserId = 0
                    newOrderItem.LineDiscountUserId = 0
                    newOrderItem.PriceChangeUserId = 0
                    newOrderItem.ItemStatusID = eItemStatusID.NewItem
                    newOrderItem.ItemName = itemName
                    newOrderItem.PriceTotal = price
                    newOrderItem.PriceEach = price
                    newOrderItem.OriginalPrice = price
                    newOrderItem.ItemId = 0
                    newOrderItem.ItemType = eItemTypeId.Misc
                    newOrderItem.TaxRateId = CShort(taxRateId)
                    newOrderItem.Modifiers = New ObservableCollection(Of TicketDetail)()
                    newOrderItem.HoldTime = Now
                    ' A fresh guid identifies the line, and later modifiers are matched against
                    ' it.
                    newOrderItem.OrderItemGuid = System.Guid.NewGuid().ToString()
                    newOrderItem.PrepPrinterString = prepPrinters
                    newOrderItem.LabelPrinterString = "11111"
                    'find the guest to add the item to
                    For Each g As GuestCheck In GuestCheckList
                        ' Only the first guest check whose id matches the current guest receives
                        ' the item.
                        If g.GuestID = CurrentOrderInfo.CurrentGuestId Then
                            g.OrderItems.Add(newOrderItem)
                            SelectedOrderItem.OrderItemGuid = newOrderItem.OrderItemGuid
                            guestCheckFound = True
                            Exit For
                        End If
                    Next
                    ' If the current guest has no check yet, one is created for the new item.
                    If Not guestCheckFound Then
                        Dim guestCheck = New GuestCheck()
                        guestCheck.GuestID = CurrentOrderInfo.CurrentGuestId
                        guestCheck.OrderItems.Add(newOrderItem)
                        SelectedOrderItem.OrderItemGuid = newOrderItem.OrderItemGuid
                        GuestCheckList.Add(guestCheck)
                        guestCheckFound = True
                    End If
                Else
                    Dim newModifier = New TicketDetail() With {
                        .ItemNameLength = Me.itemNameLength,
                        .AppThemeDark = Me.Dataservice.AppTheme.AppThemeDark.ToString()
                    }
                    ' we are adding a modifier
                    For Each g As GuestCheck In GuestCheckList
                        ' Every order item in every guest check is searched. Any item whose guid
                        ' equals itemGuid gets a modifier.
                        For Each o As TicketDetail In g.OrderItems
                            If o.OrderItemGuid = itemGuid Then
                                newModifier.ItemId = 0
                                newModifier.ItemStatusID = eItemStatusID.NewItem
                                newModifier.ItemType = eItemTypeId.Modifier
                                newModifier.ItemName = itemName
                                ' The modifier takes the parent's quantity, so its total scales
                                ' with it. For example, a price of 2.5 with a quantity of 3 gives
                                ' 2.50 each and 7.50 in total.
                                newModifier.Qty = o.Qty

                                newModifier.PriceEach = CDbl(FormatNumber(price, 2))
                                newModifier.PriceTotal = CDbl(FormatNumber((o.Qty * newModifier.PriceEach), 2))
                                newModifier.PrepText = itemName
                                newModifier.PreptextLanguage2 = newModifier.PrepText
                                ' The modifier stores the guid held by SelectedOrderItem, not
                                ' itemGuid. When the call comes from AddMiscItemMobile, the two
                                ' are the same.
                                newModifier.OrderItemGuid = SelectedOrderItem.OrderItemGuid
                                newModifier.InventoryAdjust = 1
                                ' If no item matches, nothing is added, but the totals below are
                                ' still recomputed.
                                o.Modifiers.Add(newModifier)
                            End If
                        Next
                    Next
                End If
                'update item counts, totals etc
                GetTotals(CurrentOrderInfo, GuestCheckList)

            Catch ex As Exception
                ' Errors are logged and not rethrown, so callers continue as if the add succeeded.
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class


End Namespace
