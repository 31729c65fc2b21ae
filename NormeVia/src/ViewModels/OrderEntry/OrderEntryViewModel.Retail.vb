' Adds retail items to the open order from scanned barcodes and from weighed bulk items. A scanned
' code either takes the random-weight path or is matched, ignoring spaces and case, against
' regular items, bar items and discounts; a hit adds the item or applies the discount. A weighed
' bulk item becomes a new ticket line priced by weight and goes into the current guest's check as
' the selected item. Totals, the menu view, the optional label and the pole display are then
' refreshed, and popup-close and snackbar messages are sent.
Imports System.Collections.ObjectModel
Imports NormeVia.ViewModels.Base
Imports LormeTia
Imports Xamarin.Forms
Imports PosExtensions
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry

    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        Public Async Function BarcodeScanned(sku As String) As Task
            Try
                ' Null, empty or whitespace-only scans are ignored.
                If sku Is Nothing OrElse Len(Trim(sku)) = 0 Then Exit Function
                ' Random-weight codes are handled entirely by AddRandomWeight and are never
                ' matched against items or discounts.
                If MiscUtilities.IsRandomWeightBarcode(sku, randomWeightBarcodePrefix) Then
                    Await AddRandomWeight(sku)
                    Exit Function
                End If

                ' Both sides lose all spaces and are lowercased, so "AB 12" matches "ab12".
                ' DefaultIfEmpty(0) makes 0 mean "not found".
                Dim regularItemId As Integer = RegularMenuItems.Where(Function(x) Replace(x.SKU, " ", "").ToLower = Replace(sku, " ", "").ToLower).Select(Function(x) x.RegularItemId).DefaultIfEmpty(0).FirstOrDefault()
                If regularItemId = 0 Then
                    ' Bar items are searched only when no regular item matched, and a bar hit also
                    ' reaches AddSku through the same variable.
                    regularItemId = barMenuItems.Where(Function(x) Replace(x.ItemSku, " ", "").ToLower = Replace(sku, " ", "").ToLower).Select(Function(x) x.BarItemId).DefaultIfEmpty(0).FirstOrDefault()
                End If
                ' The discount lookup is independent of the item lookup, so a code that matches
                ' both an item and a discount adds the item and applies the discount.
                Dim discountId As Integer = DiscountsAllList.Where(Function(x) Replace(x.SKU, " ", "").ToLower = Replace(sku, " ", "").ToLower).Select(Function(x) x.DiscountId).DefaultIfEmpty(0).FirstOrDefault

                If regularItemId > 0 Then
                    ' AddSku gets the raw scanned sku, not the id found here.
                    Await AddSku(sku, False)
                End If
                If discountId > 0 Then
                    DiscountAddButtonClicked(discountId, True) 'bypass popup message
                End If
            Catch ex As Exception
                ' Errors are logged and swallowed, so a failed scan changes nothing visible.
                WriteErrorLog(ex)
            End Try
        End Function

        Public Async Function AddBulkItem(itemWeight As Double) As Task
            Try
                Dim addNewGuestcheck As New GuestCheck
                Dim regularItem = New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString}

                With _BulkItemSelected
                    Dim isExcludedFromSpecialPricing As Boolean = .ExcludeFromSpecialPricing.GetValueOrDefault
                    Dim specialPrice As Double = SpecialPriceRegularMenuItem(_BulkItemSelected)

                    ' Price is the unit price times the weight times the multiplier: 4.00 × 2.5 ×
                    ' 1 gives 10.00. A missing multiplier yields 0, so the price is 0.
                    Dim price As Double = specialPrice * itemWeight * .PriceByWeightMultiplier.GetValueOrDefault
                    Dim priceEach As Double = price

                    Dim newTicketDetail = New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString}
                    regularItem = newTicketDetail
                    With _BulkItemSelected
                        ' Quantity stays 1 whatever the weight; the weight is carried in ItemName,
                        ' PrepText and PrepText2 instead.
                        regularItem.Qty = 1
                        regularItem.UserId = CurrentUser.UserId
                        regularItem.CompUserId = 0
                        regularItem.VoidUserId = 0
                        regularItem.LineDiscountUserId = 0
                        regularItem.PriceChangeUserId = 0
                        regularItem.InitialQty = 1
                        regularItem.ItemStatusID = eItemStatusID.NewItem
                        regularItem.ItemName = itemWeight & weightScaleUnit & " " & .ItemName & " (" & FormatNumber(specialPrice, 2) & "/" & .PriceByWeightSuffix & ")"
                        regularItem.PriceTotal = price
                        regularItem.PriceEach = price
                        regularItem.OriginalPrice = regularItem.PriceEach
                        regularItem.ItemId = .RegularItemId
                        regularItem.ItemType = eItemTypeId.RegularItem
                        regularItem.PriceByWeight = True
                        regularItem.PrepText2 = "<weight>" & itemWeight * .PriceByWeightMultiplier & "</weight>"
                        regularItem.TaxRateId = .TaxRateId
                        regularItem.InventoryAdjust = 1
                        regularItem.Modifiers = New ObservableCollection(Of TicketDetail)
                        regularItem.HoldTime = Now()
                        ' Each line gets a fresh GUID, so two identical weighings remain separate
                        ' lines.
                        regularItem.OrderItemGuid = System.Guid.NewGuid.ToString
                        regularItem.PrepPrinterString = MiscUtilities.PrepPrinterBinaryString(.Prep1, .Prep2, .Prep3, .Prep4, .Prep5, .Prep6, .Prep7, .Prep8, .Prep9, .Prep10, .Prep11, .Prep12)
                        regularItem.PrepText = itemWeight & weightScaleUnit & " " & .PrepText
                        regularItem.LabelPrinterString = MiscUtilities.LabelPrinterBinaryString(.Label1, .Label2, .Label3, .Label4, .Label5)
                        regularItem.RevenueCenterId = .RevenueCenterId
                    End With

                    Dim itemAddedToGuestCheck As Boolean = False
                    ' The item goes into the first check whose GuestID equals the current guest.
                    For Each g In GuestCheckList
                        If g.GuestID = CurrentOrderInfo.CurrentGuestId Then 'if item is being added to an existing guest check add it there, otherwise add a new guestcheck to the list
                            g.OrderItems.Add(regularItem)
                            SelectedOrderItem = regularItem
                            itemAddedToGuestCheck = True
                            Exit For
                        End If
                    Next

                    ' If no check exists for the current guest, a new one is created holding just
                    ' this item.
                    If itemAddedToGuestCheck = False Then
                        addNewGuestcheck.GuestID = CurrentOrderInfo.CurrentGuestId
                        addNewGuestcheck.OrderItems.Add(regularItem)
                        SelectedOrderItem = regularItem
                        GuestCheckList.Add(addNewGuestcheck)
                    End If

                    ' This runs after SelectedOrderItem is set so the index points at the new
                    ' line.
                    SetGuestCheckSelectedItemIndex()

                End With
                If Await GetBooleanSetting("PrintBulkItemLabel") = True Then PrintBulkItemLabel(regularItem)

                If poleDisplayEnabled Then PoleDisplayOutput(regularItem.ItemName, FormatCurrency(regularItem.PriceEach), False)
                ' Totals are recomputed only after the item is in a guest check, so they include
                ' it.
                GetTotals(CurrentOrderInfo, GuestCheckList)
                Await MenuCategorySelected(SelectedMenuCategoryId)
                ' This closes the weight-entry popup before the snackbar confirms the addition.
                WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage)
                WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {
                    .BackgroundColor = "darkgreen",
                    .TextColor = "white",
                    .Text = BulkItemSelected.ItemName & " added to order"
                })
            Catch ex As Exception
                ' Any failure skips all remaining steps, such as label printing, totals and
                ' messages, leaving only the log entry.
                WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
