' Recomputes an order's subtotal, its three tax amounts, its three bar tax-included amounts and
' its grand total from the items on its guest checks. It writes each result onto the Ticket and
' returns the total. A first pass refreshes time-based quantities and percentage line discounts
' and sums the subtotal. A second pass sorts each item's net amount by tax level into taxable or
' tax-included buckets, and a final loop turns those buckets into taxes. The VatTax setting
' decides whether taxes are added on top of prices or taken out of them.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports NormeVia.OrderEntry.Helper
Imports NormeVia.ViewModels.OrderEntry.Dtos

Namespace ViewModels.OrderEntry

    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel


        ''' <summary>
        ''' Any exception is logged and gives 0, and fields already written to order keep their new
        ''' values.
        ''' </summary>
        Private Function GetTotalFix(order As Ticket, guestCheckList As ObservableCollection(Of GuestCheck)) As Double
            Try
                ' An order with OrderTypeId 0 gets a total of 0, and none of its fields are
                ' touched.
                If order.OrderTypeId = 0 Or IsNothing(order) Then Return 0

                ' Called before any accumulation, because the tax fields below are added to with
                ' += rather than assigned.
                ClearTaxTotals(order)

                ' The flag comes from the order type matching CurrentOrderInfo, not from order's
                ' own OrderTypeId, and it picks which tax-included path the second pass takes.
                Dim taxIncluded = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = CurrentOrderInfo.OrderTypeId).FirstOrDefault.BarMenuTaxIncluded

                Dim subtotal As Double = 0
                ' Each bucket is indexed by tax level and holds indices 0 to 10, while the tax
                ' loop reads levels 1 to 10, so a TaxRateId above 10 raises an error that is
                ' caught below.
                Dim taxableTotal(10) As Double
                Dim nonTaxableTotal(10) As Double
                Dim itemsSold(10) As Double

                For Each check As GuestCheck In guestCheckList

                    For Each item In check.OrderItems

                        ' Removed and comped items count toward nothing in either pass.
                        If item.ItemStatusID <> eItemStatusID.RemoveItem And item.ItemStatusID <> eItemStatusID.CompItem Then
                            If item.ItemStatusID = eItemStatusID.TimeBasedActive Then
                                Dim MenuItem As RegularMenu = RegularMenuItems.Where(Function(x) x.RegularItemId = item.ItemId).FirstOrDefault
                                If item.ItemStatusID = eItemStatusID.TimeBasedActive Then
                                    If MenuItem.TimeInterval = 0 Then
                                        ' The quantity is the elapsed units since the hold time
                                        ' plus one, so a started unit is billed. Held at 10:00
                                        ' with the time now 10:37 and TimeInterval 0, it gives 37
                                        ' + 1 = 38 minutes. TimeInterval 1 bills hours, and any
                                        ' other value falls back to minutes.
                                        item.Qty = DateDiff(DateInterval.Minute, item.HoldDateTime.Value, Now) + 1
                                    ElseIf MenuItem.TimeInterval = 1 Then
                                        item.Qty = DateDiff(DateInterval.Hour, item.HoldDateTime.Value, Now) + 1
                                    Else
                                        item.Qty = DateDiff(DateInterval.Minute, item.HoldDateTime.Value, Now) + 1
                                    End If

                                    ' A hold time in the future gives a zero or negative
                                    ' difference, so the quantity is floored at 1.
                                    item.Qty = If(item.Qty > 0, item.Qty, 1)

                                End If
                                ' When several time-based items exist, the field ends up holding
                                ' the quantity of the last one processed.
                                StopTimerTimeElapsed = item.Qty.ToString
                            End If

                            item.PriceTotal = item.Qty * item.PriceEach
                            If item.LineItemDiscountType = 1 Then
                                If item.LineItemDiscountValue > 0 Then
                                    ' Percentage discount: a value of 15 on a selected total of
                                    ' 20.00 gives 15 * 20.00 * 0.01 = 3.00. Other discount types
                                    ' keep the LineItemDiscountAmount already on the item.
                                    item.LineItemDiscountAmount = item.LineItemDiscountValue * GetSelectedOrderItemTotalPrice(lineItemDiscountsIncludeModifiers, item.OrderItemGuid) * 0.01

                                End If
                            End If
                            subtotal += item.PriceTotal

                            For Each modifier In item.Modifiers
                                ' Modifier prices are per unit of the parent item, so they are
                                ' multiplied by its quantity. Unlike the later passes, coupon-type
                                ' modifiers are counted here.
                                subtotal += item.Qty * modifier.PriceEach

                            Next

                            ' FormatNumber rounds to two decimals and returns text, which is
                            ' converted back to Double for the subtraction, so 3.333 is taken off
                            ' as 3.33. The tax buckets below subtract the unrounded amounts.
                            subtotal -= FormatNumber(item.LineItemDiscountAmount, 2)
                            subtotal -= FormatNumber(item.PreTaxDiscountAmount, 2)


                        End If

                    Next
                Next

                order.Subtotal = subtotal
                For Each check As GuestCheck In guestCheckList
                    For Each item In check.OrderItems
                        If item.ItemStatusID <> eItemStatusID.RemoveItem And item.ItemStatusID <> eItemStatusID.CompItem Then

                            ' Items with no TaxRateId are taxed at level 1.
                            Dim taxNumber = If(item.TaxRateId, 1)

                            'Order Items Subtotal
                            If item.ItemType = eItemTypeId.OrderItem Then
                                ' barSubtotal is a field, not a local, and only OrderItem-type
                                ' items are added to it, net of discounts and without coupon
                                ' modifiers.
                                barSubtotal(taxNumber) += item.Qty * item.PriceEach

                                For Each modifier In item.Modifiers.Where(Function(x) x.ItemType <> eItemTypeId.Coupon)
                                    barSubtotal(taxNumber) += item.Qty * modifier.PriceEach
                                Next

                                barSubtotal(taxNumber) -= item.LineItemDiscountAmount
                                barSubtotal(taxNumber) -= item.PreTaxDiscountAmount

                            End If

                            If Not taxIncluded Then

                                ' When the order type charges takeout containers, items flagged
                                ' TakeoutNonTaxable stay out of the taxable bucket.
                                If Not (CurrentOrderInfo.OrderType.ChargeTakeoutContainers And item.TakeoutNonTaxable) Then

                                    taxableTotal(taxNumber) += item.Qty * item.PriceEach
                                    For Each modifier In item.Modifiers.Where(Function(x) x.ItemType <> eItemTypeId.Coupon)
                                        taxableTotal(taxNumber) += item.Qty * modifier.PriceEach
                                    Next

                                    taxableTotal(taxNumber) -= item.LineItemDiscountAmount
                                    taxableTotal(taxNumber) -= item.PreTaxDiscountAmount

                                End If

                            Else

                                ' With tax-included pricing, items other than OrderItem type are
                                ' still taxed on top of their price. OrderItem-type items go to
                                ' itemsSold instead, and their tax is taken out of the price
                                ' later.
                                If item.ItemType <> eItemTypeId.OrderItem Then
                                    'Tax Incl Tips  
                                    If Not (CurrentOrderInfo.OrderType.ChargeTakeoutContainers And item.TakeoutNonTaxable) Then

                                        taxableTotal(taxNumber) += item.Qty * item.PriceEach
                                        For Each modifier In item.Modifiers.Where(Function(x) x.ItemType <> eItemTypeId.Coupon)
                                            taxableTotal(taxNumber) += item.Qty * modifier.PriceEach
                                        Next

                                        taxableTotal(taxNumber) -= item.LineItemDiscountAmount
                                        taxableTotal(taxNumber) -= item.PreTaxDiscountAmount
                                    End If

                                Else
                                    'tax inl bar
                                    itemsSold(taxNumber) += item.Qty * item.PriceEach
                                    For Each modifier In item.Modifiers.Where(Function(x) x.ItemType <> eItemTypeId.Coupon)
                                        itemsSold(taxNumber) += item.Qty * modifier.PriceEach
                                    Next
                                    itemsSold(taxNumber) -= item.LineItemDiscountAmount
                                    itemsSold(taxNumber) -= item.PreTaxDiscountAmount

                                End If

                            End If

                        End If
                    Next


                Next

                For orderTaxLevel = 1 To 10

                    If itemsSold(orderTaxLevel) > 0 Then  'FOR TIPS SECTION
                        ' Extracts the tax already inside a price: 10.80 at a rate of 0.08 gives
                        ' 10.80 / 1.08 * 0.08 = 0.80, so rates act as fractions, not percents.
                        order.BarTaxInc1 += itemsSold(orderTaxLevel) / (GetTaxRateValue(orderTaxLevel, 1) + 1) * GetTaxRateValue(orderTaxLevel, 1)
                        order.BarTaxInc2 += itemsSold(orderTaxLevel) / (GetTaxRateValue(orderTaxLevel, 2) + 1) * GetTaxRateValue(orderTaxLevel, 2)
                        order.BarTaxInc3 += itemsSold(orderTaxLevel) / (GetTaxRateValue(orderTaxLevel, 3) + 1) * GetTaxRateValue(orderTaxLevel, 3)
                    End If

                    If taxableTotal(orderTaxLevel) > 0 Then

                        'FOR RECEIPT AND OTHER TYPES OF PRINTS
                        If VatTax = False Then
                            ' Add-on tax is applied only when the level's net amount reaches the
                            ' rate's minimum charge; for example, 25.00 at 0.07 adds 1.75 to Tax1.
                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) >= GetTaxRateMinimumCharge(orderTaxLevel, 1) Then
                                order.Tax1 += (GetTaxRateValue(orderTaxLevel, 1) * (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)))

                            End If

                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) >= GetTaxRateMinimumCharge(orderTaxLevel, 2) Then
                                order.Tax2 += (GetTaxRateValue(orderTaxLevel, 2) * (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)))

                            End If

                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) >= GetTaxRateMinimumCharge(orderTaxLevel, 3) Then
                                order.Tax3 += (GetTaxRateValue(orderTaxLevel, 3) * (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)))

                            End If
                        Else
                            'CANADA VAT FEDERAL QUEBEC WAY
                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) >= GetTaxRateMinimumCharge(orderTaxLevel, 1) Then
                                If deductFixedDiscountFromVatTotal Then
                                    ' Runs once for every level that passes the Tax1 minimum, and
                                    ' each such level loses the whole order discount. The reduced
                                    ' amount also feeds the Tax2 and Tax3 checks that follow.
                                    CalculateDiscounts(order)


                                    taxableTotal(orderTaxLevel) -= order.Discount
                                End If
                                ' VAT mode extracts tax from the price in the same way as the bar
                                ' case.
                                order.Tax1 += (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)) / (GetTaxRateValue(orderTaxLevel, 1) + 1) * GetTaxRateValue(orderTaxLevel, 1)

                            End If

                            ' Tax2 and Tax3 here need the amount to be strictly above the minimum,
                            ' while Tax1 accepts an amount equal to it.
                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) > GetTaxRateMinimumCharge(orderTaxLevel, 2) Then
                                order.Tax2 += (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)) / (GetTaxRateValue(orderTaxLevel, 2) + 1) * GetTaxRateValue(orderTaxLevel, 2)

                            End If

                            If taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel) > GetTaxRateMinimumCharge(orderTaxLevel, 3) Then
                                order.Tax3 += (taxableTotal(orderTaxLevel) - nonTaxableTotal(orderTaxLevel)) / (GetTaxRateValue(orderTaxLevel, 3) + 1) * GetTaxRateValue(orderTaxLevel, 3)

                            End If
                        End If

                    End If

                Next
                ' Tax-exempt orders still go through the calculation above, and then all six tax
                ' fields are zeroed.
                If order.TaxExempt = True Then
                    order.Tax1 = 0
                    order.Tax2 = 0
                    order.Tax3 = 0
                    order.BarTaxInc1 = 0
                    order.BarTaxInc2 = 0
                    order.BarTaxInc3 = 0
                End If

                ' order.Discount is whatever value the order holds at this point, which
                ' CalculateDiscounts may have just refreshed in VAT mode.
                order.OrderTotal = order.Subtotal.Value + order.DeliveryCharge.Value + order.SurchargeAmount.Value + order.GratuityAmount.Value - order.Discount.Value
                If VatTax = False Then
                    ' In VAT mode the taxes are already inside the prices, so they are not added.
                    ' The bar tax-included amounts are not added in either mode.
                    order.OrderTotal += order.Tax1.Value + order.Tax2.Value + order.Tax3.Value
                End If
                ' The total is both stored on order and returned.
                Return order.OrderTotal
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "GetTotalFix")
            End Try
            Return 0
        End Function


    End Class
End Namespace
