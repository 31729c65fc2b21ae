''' <summary>
''' The split rules of the order entry screen that need no server: an even split starts at two
''' orders and never goes below two, a split by item starts with every line on check one as guest
''' 1, and moving a line with its modifiers to another check leaves check one's totals to the lines
''' it keeps, until the line is moved back.
''' </summary>
Public Class SplitTests

    <Theory>
    <InlineData("SPLITEVEN", 2)>
    <InlineData("SPLITEVEN,SPLITEVENPLUS,SPLITEVENPLUS", 4)>
    <InlineData("SPLITEVEN,SPLITEVENMINUS", 2)>
    <InlineData("SPLITEVEN,SPLITEVENPLUS,SPLITEVENPLUS,SPLITEVENMINUS", 3)>
    Public Async Function SplitEven_CountsOrdersFromTwo(buttons As String, orders As Integer) As Task
        Dim entry = Screen({Line(1, 10)})

        For Each button In buttons.Split(","c)
            Await entry.GuestCheckButtonClicked(button)
        Next

        Assert.Equal(orders, entry.SplitEvenOrderCount)
    End Function

    <Fact>
    Public Async Function SplitByItem_PutsEveryLineOnGuestOne_KeepingTheTotals() As Task
        Dim entry = Screen({Line(1, 10)}, {Line(2, 5, 1)})

        Await entry.GuestCheckButtonClicked("SPLITBYITEM")

        Assert.True(entry.SplitByItemVisible)
        Assert.All(entry.GuestCheckList.SelectMany(Function(x) x.OrderItems), Sub(x)
                                                                                  Assert.Equal(1, x.GuestId)
                                                                                  Assert.True(x.SplitButtonsVisible)
                                                                              End Sub)
        Assert.Equal(22, entry.CurrentOrderInfo.Subtotal.Value, 2)
    End Function

    <Fact>
    Public Async Function MovingALine_TakesItAndItsModifiersOffCheckOnesTotals_UntilMovedBack() As Task
        Dim moved = Line(2, 5, 1)
        Dim entry = Screen({Line(1, 10), moved})
        Await entry.GuestCheckButtonClicked("SPLITBYITEM")

        entry.SplitByItem1To2Command.Execute(moved.OrderItemGuid)

        Assert.Same(moved, entry.GuestCheckList2.Single.OrderItems.Single)
        Assert.Equal(10, entry.CurrentOrderInfo.Subtotal.Value, 2)
        Assert.Equal(11, entry.CurrentOrderInfo.OrderTotal.Value, 2)

        entry.SplitByItem2To1Command.Execute(moved.OrderItemGuid)

        Assert.Empty(entry.GuestCheckList2.Single.OrderItems)
        Assert.Equal(22, entry.CurrentOrderInfo.Subtotal.Value, 2)
    End Function

End Class
