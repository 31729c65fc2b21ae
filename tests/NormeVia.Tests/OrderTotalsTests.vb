Imports LormeTia

''' <summary>
''' The order totals and taxes the order entry screen works out with no server: quantity times
''' price with per-unit modifiers over every guest check, voided lines left out, each tax part of
''' a line's rate from its minimum, exemption, untaxed takeout lines, tax pulled out of VAT prices,
''' percentage line discounts, and charges added to the total.
''' </summary>
Public Class OrderTotalsTests

    <Fact>
    Public Sub Totals_CoverEveryCheck_ModifiersPerUnit_VoidedLinesLeftOut()
        Dim voided = Line(1, 100)
        voided.ItemStatusID = Enums.eItemStatusID.RemoveItem
        Dim comped = Line(1, 50)
        comped.ItemStatusID = Enums.eItemStatusID.CompItem

        Dim order = Screen({Line(2, 5, 1.5), voided}, {Line(1, 10), comped}).CurrentOrderInfo

        Assert.Equal(23, order.Subtotal.Value, 2)
        Assert.Equal(1.84, order.Tax1.Value, 2)
        Assert.Equal(0.46, order.Tax2.Value, 2)
        Assert.Equal(25.3, order.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Sub QuantityChange_RepricesTheLineAndItsModifiers()
        Dim entry = Screen({Line(1, 2.5, 0.75)})

        entry.SelectedOrderItem.Qty = 3
        entry.UpdateQuantity()

        Assert.Equal(7.5, entry.SelectedOrderItem.PriceTotal.Value, 2)
        Assert.Equal(2.25, entry.SelectedOrderItem.Modifiers(0).PriceTotal.Value, 2)
        Assert.Equal(9.75, entry.CurrentOrderInfo.Subtotal.Value, 2)
    End Sub

    <Theory>
    <InlineData(8, 0)>
    <InlineData(10, 0.5)>
    <InlineData(12, 0.6)>
    Public Sub Tax_IsChargedFromTheRatesMinimumOn(price As Double, tax As Double)
        Dim item = Line(1, price)
        item.TaxRateId = 2

        Dim order = Screen({item}).CurrentOrderInfo

        Assert.Equal(tax, order.Tax1.Value, 2)
        Assert.Equal(price + tax, order.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Sub TaxExemptOrder_PaysNoTax()
        Dim entry = Screen({Line(1, 10)})

        entry.CurrentOrderInfo.TaxExempt = True
        entry.UpdateQuantity()

        Assert.Equal(0, entry.CurrentOrderInfo.Tax1.Value + entry.CurrentOrderInfo.Tax2.Value)
        Assert.Equal(10, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Sub TakeoutNonTaxableLine_IsUntaxedWhereTheOrderTypeChargesContainers()
        Dim takeout = Line(1, 10)
        takeout.TakeoutNonTaxable = True

        Dim order = Screen({takeout, Line(1, 10)}).CurrentOrderInfo

        Assert.Equal(20, order.Subtotal.Value, 2)
        Assert.Equal(0.8, order.Tax1.Value, 2)
    End Sub

    <Fact>
    Public Sub VatPrices_HoldTheirTax_AndTheTotalIsThePrice()
        Dim entry = Screen({Line(1, 108)})

        entry.VatTax = True
        entry.UpdateQuantity()

        Assert.Equal(8, entry.CurrentOrderInfo.Tax1.Value, 2)
        Assert.Equal(108 / 1.02 * 0.02, entry.CurrentOrderInfo.Tax2.Value, 2)
        Assert.Equal(108, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Sub PercentageLineDiscount_ComesOffTheSubtotalAndTheTaxedAmount()
        Dim discounted = Line(2, 12.5)
        discounted.LineItemDiscountType = 1
        discounted.LineItemDiscountValue = 10

        Dim order = Screen({discounted}).CurrentOrderInfo

        Assert.Equal(2.5, discounted.LineItemDiscountAmount, 2)
        Assert.Equal(22.5, order.Subtotal.Value, 2)
        Assert.Equal(1.8, order.Tax1.Value, 2)
    End Sub

    <Fact>
    Public Sub DeliveryChargeAndGratuity_AreAddedToTheTotal()
        Dim entry = Screen({Line(1, 10)})

        ' The surcharge is the order type's (none for type 1), worked out with the totals.
        With entry.CurrentOrderInfo
            .DeliveryCharge = 3
            .SurchargeAmount = 2
            .GratuityAmount = 4
        End With
        entry.UpdateQuantity()

        Assert.Equal(10, entry.CurrentOrderInfo.Subtotal.Value, 2)
        Assert.Equal(18, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Sub

End Class
