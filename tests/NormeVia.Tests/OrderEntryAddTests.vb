Imports LormeTia

''' <summary>
''' What adding to the guest check does to the order's totals with no server: a misc line is
''' taxed at its own rate, a misc modifier is charged per unit of its line, and the totals view
''' shows the tax parts together and the total to the cent.
''' </summary>
Public Class OrderEntryAddTests

    <Fact>
    Public Async Function MiscItem_IsANewLineTaxedAtItsRate() As Task
        Dim entry = Screen({Line(1, 2)})

        Await entry.AddMiscItem("Gift Wrap", 12, 2, "000000000000", String.Empty)

        Dim misc = entry.GuestCheckList(0).OrderItems.Last
        Assert.Equal("Gift Wrap", misc.ItemName)
        Assert.Equal(14, entry.CurrentOrderInfo.Subtotal.Value, 2)
        ' Rate 1 on the first line: 8% and 2% of 2; rate 2 on the misc line: 5% of 12.
        Assert.Equal(0.76, entry.CurrentOrderInfo.Tax1.Value, 2)
        Assert.Equal(14.8, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Function

    <Fact>
    Public Async Function MiscModifier_IsChargedPerUnitOfItsLine() As Task
        Dim entry = Screen({Line(3, 2)})
        Dim item = entry.SelectedOrderItem

        Await entry.AddMiscItem("Extra Sauce", 0.5, 1, "000000000000", item.OrderItemGuid)

        Assert.Single(item.Modifiers)
        Assert.Equal(1.5, item.Modifiers(0).PriceTotal.Value, 2)
        Assert.Equal(7.5, entry.CurrentOrderInfo.Subtotal.Value, 2)
    End Function

    <Fact>
    Public Sub Totals_ShowTheTaxPartsTogetherAndTheTotalToTheCent()
        Dim order = Screen({Line(2, 5.005, 1.5)}).CurrentOrderInfo

        Assert.Equal(order.Tax1.Value + order.Tax2.Value, order.TaxTotal.Value, 6)
        Assert.Equal(Math.Round(order.OrderTotal.Value, 2), order.OrderTotalRounded.Value)
        Assert.Equal(14.31, order.OrderTotalRounded.Value)
    End Sub

End Class
