' Applies one pre-tax discount to every eligible, matching line item across all guest checks. It
' first finds the discount's running state in DiscountsCurrentList. It then walks each check's
' items and maps each item type to a menu type. A quantity is limited by the discount's
' ItemsPerTicket cap, and an item is matched against the assignment by exact item, by whole menu
' type or by menu category. Each matched item receives a flat or percentage amount, and the
' discount's running count and amount grow as it goes. Because those running totals live on the
' shared discount object, repeated calls accumulate toward the same cap.
#Region " Imports "

Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions
Imports SettingsHelpers

#End Region

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region " Discount Functions "

    ''' <summary>
    ''' Applies the discount identified by discountGuid to items that match discountAssignment.
    ''' Results are written directly onto the matched TicketDetail objects and the discount entry;
    ''' nothing is returned.
    ''' </summary>
    Private Sub DiscountFindOnOrderPreTax(ByVal discountGuid As String, ByVal discountAssignment As DiscountAssignment)
        Try
            Dim itemMenuType As Integer = 0
            Dim totalDiscAmt As Double = 0
            Dim discountItemCount As Integer = 0
            Dim discountsApplied As Integer = 0
            ' When the discount is reported as multi-part, this routine leaves every item and
            ' total untouched.
            If Me.IsMultiPartDiscountPreTax(discountGuid) Then
                Exit Sub
            End If

            ''*************** Find Discount Count
            Dim discount = Me.DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = discountGuid).FirstOrDefault
            For Each chk As GuestCheck In GuestCheckList
                ' Items that already carry a non-zero pre-tax discount are skipped, as are items
                ' marked for removal. Setting PreTaxDiscountAmount below is what keeps an item
                ' from being discounted twice on later calls.
                For Each orderItem As TicketDetail In chk.OrderItems.Where(Function(x) x.PreTaxDiscountAmount = 0 AndAlso x.MarkedForRemoval = False)
                    ' ItemType 1 and 8 map to MenuType 1, and 3 and 9 map to MenuType 3; any other
                    ' item type gets 0.
                    If orderItem.ItemType = eItemTypeId.RegularItem OrElse orderItem.ItemType = eItemTypeId.RegularModifier Then
                        itemMenuType = 1
                    ElseIf orderItem.ItemType = eItemTypeId.BarItem OrElse orderItem.ItemType = eItemTypeId.BarModifier Then
                        itemMenuType = 3
                    Else
                        itemMenuType = 0
                    End If

                    ' Starts from the full line quantity before the cap is applied. The cap is
                    ' computed for every item, even ones that will not match.
                    discountItemCount = CInt(orderItem.Qty)
                    ' discountsApplied stays 0, so the cap is ItemsPerTicket. For example,
                    ' ItemsPerTicket 4, already counted 3 and Qty 2 discounts only 1. When
                    ' ItemsPerTicket is Nothing the comparison is Nothing and the full quantity is
                    ' used.
                    If discountItemCount + discount.CurrentDiscountItemCount > discount.ItemsPerTicket - discountsApplied Then
                        ' If the running count already equals the cap, this yields 0. For example,
                        ' ItemsPerTicket 4 with 4 counted gives 0, so the resulting amount is 0.
                        discountItemCount = discount.ItemsPerTicket.Value - discount.CurrentDiscountItemCount
                    End If


                    ' ItemType 0 means a single menu item identified by ItemId. ItemId 0 means
                    ' every item of the assignment's menu type. Otherwise ItemId is compared to
                    ' the item's menu category.
                    If discountAssignment.ItemType = 0 Then
                        If itemMenuType = discountAssignment.MenuType AndAlso orderItem.ItemId = discountAssignment.ItemId AndAlso orderItem.ExcludeFromDiscounts = False Then
                            ' Calculation 0 is a flat amount per unit, so Amount 3 with count 2
                            ' gives 6. Any other value is a percentage of PriceEach, so Amount 10,
                            ' count 2 and PriceEach 5.00 give 2 * 10 * 5 * 0.01 = 1.00.
                            If discount.Calculation = 0 Then
                                totalDiscAmt = discount.Amount.Value * discountItemCount
                            Else
                                totalDiscAmt = (discountItemCount * discount.Amount.Value * orderItem.PriceEach.Value * 0.01)
                            End If
                            ' These totals accumulate across every matched item. The tax rate id
                            ' is overwritten each time, so it ends up as the last matched item's
                            ' rate.
                            discount.CurrentDiscountItemCount += discountItemCount
                            discount.CurrentDiscountAmount += totalDiscAmt
                            discount.CurrentDiscountItemTaxRateId = orderItem.TaxRateId

                            'Discounting Item
                            orderItem.DiscountQty += discountItemCount
                            orderItem.DiscountId = discount.DiscountId
                            ' The display name is looked up in Dataservice.Discounts rather than
                            ' DiscountsCurrentList.
                            orderItem.PreTaxDiscountName = Dataservice.Discounts.Where(Function(x) x.CurrentDiscountGuid = discountGuid).Select(Function(x) x.DiscountName).FirstOrDefault
                            ' Only a partial discount of a multi-unit line gets a count suffix.
                            ' For example, Qty 3 with count 2 appends " (2)", while Qty 2 with
                            ' count 2 appends nothing.
                            If orderItem.Qty > 1 AndAlso orderItem.Qty > discountItemCount Then orderItem.PreTaxDiscountName &= " (" & discountItemCount & ")"
                            ' A non-zero amount excludes the item from future passes through the
                            ' filter above. A zero amount, for example from an exhausted cap,
                            ' leaves the item eligible again.
                            orderItem.PreTaxDiscountAmount = totalDiscAmt
                            orderItem.PreTaxDiscountId = discount.DiscountId
                            orderItem.PreTaxPercentageDiscountIncludeModifiers = discountAssignment.IncludeModifiers
                            orderItem.PreTaxDiscountCalculation = discount.Calculation
                            orderItem.PreTaxDiscountUserId = CurrentUser.UserId
                            orderItem.PreTaxDiscountCount = discountItemCount
                            orderItem.PreTaxDiscountType = discount.Calculation
                        End If
                    ElseIf discountAssignment.ItemId = 0 Then
                        If itemMenuType = discountAssignment.MenuType AndAlso orderItem.ExcludeFromDiscounts = False Then
                            ' In this branch and the category branch, the running count is clamped
                            ' to the cap before the new units are added. When ItemsPerTicket is
                            ' Nothing, the comparison is Nothing and the clamp is skipped.
                            If discount.CurrentDiscountItemCount > discount.ItemsPerTicket Then
                                discount.CurrentDiscountItemCount = discount.ItemsPerTicket.Value
                            End If

                            ' Uses the same flat-or-percentage rule as the single-item branch,
                            ' applied to any item of the matching menu type.
                            If discount.Calculation = 0 Then
                                totalDiscAmt = discountItemCount * discount.Amount.Value
                            Else
                                totalDiscAmt = (discountItemCount * discount.Amount.Value * orderItem.PriceEach.Value * 0.01)
                            End If
                            discount.CurrentDiscountItemCount += discountItemCount
                            discount.CurrentDiscountAmount += totalDiscAmt
                            discount.CurrentDiscountItemTaxRateId = orderItem.TaxRateId

                            'Discounting Item
                            orderItem.DiscountQty += discountItemCount
                            orderItem.DiscountId = discount.DiscountId
                            orderItem.PreTaxDiscountName = Dataservice.Discounts.Where(Function(x) x.CurrentDiscountGuid = discountGuid).Select(Function(x) x.DiscountName).FirstOrDefault
                            If orderItem.Qty > 1 AndAlso orderItem.Qty > discountItemCount Then orderItem.PreTaxDiscountName &= " (" & discountItemCount & ")"
                            orderItem.PreTaxDiscountAmount = totalDiscAmt
                            orderItem.PreTaxDiscountId = discount.DiscountId
                            orderItem.PreTaxPercentageDiscountIncludeModifiers = discountAssignment.IncludeModifiers
                            orderItem.PreTaxDiscountCalculation = discount.Calculation
                            orderItem.PreTaxDiscountUserId = CurrentUser.UserId
                            orderItem.PreTaxDiscountCount = discountItemCount
                            orderItem.PreTaxDiscountType = discount.Calculation
                        End If

                    Else
                        ' ItemId holds a menu category here. The category is resolved from the
                        ' item's id and type for each candidate item.
                        If itemMenuType = discountAssignment.MenuType AndAlso MenuCategoryIdFromMenuItemId(orderItem.ItemId, orderItem.ItemType) = discountAssignment.ItemId AndAlso orderItem.ExcludeFromDiscounts = False Then
                            If discount.CurrentDiscountItemCount > discount.ItemsPerTicket Then
                                discount.CurrentDiscountItemCount = discount.ItemsPerTicket.Value
                            End If

                            ' Same amount rule as the other branches: flat per unit when
                            ' Calculation is 0, otherwise a percentage of PriceEach.
                            If discount.Calculation = 0 Then
                                totalDiscAmt = discountItemCount * discount.Amount.Value
                            Else
                                totalDiscAmt = (discountItemCount * discount.Amount.Value * orderItem.PriceEach.Value * 0.01)
                            End If
                            discount.CurrentDiscountItemCount += discountItemCount
                            discount.CurrentDiscountAmount += totalDiscAmt
                            discount.CurrentDiscountItemTaxRateId = orderItem.TaxRateId

                            'Discounting Item
                            orderItem.DiscountQty += discountItemCount
                            orderItem.DiscountId = discount.DiscountId
                            orderItem.PreTaxDiscountName = Dataservice.Discounts.Where(Function(x) x.CurrentDiscountGuid = discountGuid).Select(Function(x) x.DiscountName).FirstOrDefault
                            If orderItem.Qty > 1 AndAlso orderItem.Qty > discountItemCount Then orderItem.PreTaxDiscountName &= " (" & discountItemCount & ")"
                            orderItem.PreTaxDiscountAmount = totalDiscAmt
                            orderItem.PreTaxDiscountId = discount.DiscountId
                            orderItem.PreTaxPercentageDiscountIncludeModifiers = discountAssignment.IncludeModifiers
                            orderItem.PreTaxDiscountCalculation = discount.Calculation
                            orderItem.PreTaxDiscountUserId = CurrentUser.UserId
                            orderItem.PreTaxDiscountCount = discountItemCount
                            orderItem.PreTaxDiscountType = discount.Calculation
                        End If
                    End If

                Next
            Next

        Catch ex As Exception
            ' Any exception is only logged. Changes already made to earlier items and to the
            ' discount totals remain in place.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
