Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Discounts Specific 15"

    ' to check lists of lists, so we can leave the object if checking a deeper section of code and wery specific conditions, some discounts lends them self to it, so far the rest does not meet the criteria. 
    ' and avoid extra CPU wast.

    Private Sub DiscountFindOnCurrentOrder(currentDiscountGuid As String, a As DiscountAssignment)
        ' Adds the discount to qualifying items on every guest check and raises its running count
        ' and amount. Any exception is only logged, and changes made before it stay in place.
        Try
            Dim catId As Integer = 0
            Dim assignedQty As Integer = 0
            Dim isNewDiscount As Boolean = False
            Dim discountsApplied As Integer = 0                                                ' track the real ammount of items recieving this discount 
            Dim discountAmount As Double = 0
            isNewDiscount = IsMultiPartDiscount(currentDiscountGuid)
            ' If no discount in the list has this Guid, this is Nothing and the first access to it
            ' throws, ending the walk through the Catch.
            Dim currentDiscount As Discount = DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = currentDiscountGuid).FirstOrDefault
            For Each g As GuestCheck In GuestCheckList
                For Each td As TicketDetail In g.OrderItems
                    ' Read again for each item, so it includes items discounted earlier in this
                    ' loop.
                    discountsApplied = GetExistingDiscountsApplied(currentDiscountGuid)
                    ' Only these types set catId; any other type gets 0.
                    If td.ItemType = eItemTypeId.Modifier Or
                       td.ItemType = eItemTypeId.Void Then
                        catId = 1
                    ElseIf td.ItemType = eItemTypeId.BulkComboItem Or
                       td.ItemType = eItemTypeId.BulkItem Then
                        catId = 3
                    Else
                        catId = 0
                    End If

                    assignedQty = CInt(td.Qty)

                    ' Trims the quantity so the per-ticket limit is not passed. With
                    ' ItemsPerTicket 4, count 3, nothing applied before and Qty 2, this gives 1.
                    If assignedQty + currentDiscount.CurrentDiscountItemCount > currentDiscount.ItemsPerTicket - discountsApplied Then

                        assignedQty = Math.Min(assignedQty, CInt(currentDiscount.ItemsPerTicket - currentDiscount.CurrentDiscountItemCount))
                        ' strick the amount to use 
                    End If
                    ' A trim can leave zero or less, and such items get nothing.
                    If assignedQty > 0 Then
                        If a.ItemType = 0 Then         ' its a category 
                            Dim isCat As Boolean? = (catId = a.MenuType)
                            If td.ItemId = a.ItemId And isCat Then   ' its an item of the category

                                If td.ExcludeFromDiscounts <> True Then       ' only apply fully priced items

                                    ' check for the discount type to see if by qty or value 
                                    If currentDiscount.Calculation = 0 Then
                                        ' By amount, a fixed sum per unit: 2 units at 1.5 give
                                        ' 3.0.
                                        discountAmount = (assignedQty * currentDiscount.Amount)
                                    Else        ' percent 
                                        ' By percent, of the unit price: 2 units at 10 percent of
                                        ' PriceEach 5 give 1.0.
                                        discountAmount = (assignedQty * currentDiscount.Amount) * td.PriceEach * 0.01
                                    End If

                                    currentDiscount.CurrentDiscountItemCount += assignedQty
                                    currentDiscount.CurrentDiscountAmount += discountAmount
                                    ' Holds the tax rate of the last item discounted, not one per
                                    ' item.
                                    currentDiscount.CurrentDiscountItemTaxRateId = CInt(td.TaxRateId)
                                    td.DiscountQty += assignedQty
                                    td.DiscountId = currentDiscount.DiscountId
                                End If

                            End If
                        ElseIf a.ItemId = 0 Then           ' its a menu type

                            If catId = a.MenuType AndAlso td.ExcludeFromDiscounts <> True Then
                                ' Pulls the count back to the limit before this item's quantity is
                                ' added on top.
                                If currentDiscount.CurrentDiscountItemCount > currentDiscount.ItemsPerTicket Then ' then all are qty, do not apply this discount
                                    currentDiscount.CurrentDiscountItemCount = currentDiscount.ItemsPerTicket
                                End If

                                If currentDiscount.Calculation = 0 Then
                                    discountAmount = (assignedQty * currentDiscount.Amount)
                                Else        ' percent 
                                    discountAmount = (assignedQty * currentDiscount.Amount) * td.PriceEach * 0.01
                                End If

                                currentDiscount.CurrentDiscountItemCount += assignedQty
                                currentDiscount.CurrentDiscountAmount += discountAmount
                                currentDiscount.CurrentDiscountItemTaxRateId = CInt(td.TaxRateId)
                                td.DiscountQty += assignedQty
                                td.DiscountId = currentDiscount.DiscountId
                            End If
                        Else       ' its an item only and not a category

                            ' In this branch a.ItemId is compared with the item's menu category,
                            ' not with its item id.
                            If catId = a.MenuType AndAlso
                               MenuCategoryIdFromMenuItemId(CInt(td.ItemId), CInt(td.ItemType)) = a.ItemId AndAlso
                               td.ExcludeFromDiscounts <> True Then       ' only apply fully priced items
                                If currentDiscount.CurrentDiscountItemCount > currentDiscount.ItemsPerTicket Then ' then all are qty, do not apply this discount
                                    currentDiscount.CurrentDiscountItemCount = currentDiscount.ItemsPerTicket
                                End If

                                If currentDiscount.Calculation = 0 Then
                                    discountAmount = (assignedQty * currentDiscount.Amount)
                                Else        ' percent 
                                    discountAmount = (assignedQty * currentDiscount.Amount) * td.PriceEach * 0.01
                                End If

                                currentDiscount.CurrentDiscountItemCount += assignedQty
                                currentDiscount.CurrentDiscountAmount += discountAmount
                                currentDiscount.CurrentDiscountItemTaxRateId = CInt(td.TaxRateId)
                                td.DiscountQty += assignedQty
                                td.DiscountId = currentDiscount.DiscountId
                            End If


                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Sub

#End Region

End Class
End Namespace
