Imports LormeTia

''' <summary>
''' The order edits of the order entry screen with no server: a gratuity typed on its number pad
''' is added to the order total, and a bar tab that its order total has reached takes no more
''' items (the over-limit screen shows instead), and one whose amount is above it shows no such screen.
''' </summary>
Public Class OrderEditRulesTests

    <Fact>
    Public Sub TypedGratuity_IsAddedToTheTotalAfterTax()
        Dim entry = Screen({Line(1, 20)})

        For Each key In {"5", "0", "0", "100"}
            entry.GratuityNumberPadButtonCommand.Execute(key)
        Next

        Dim order = entry.CurrentOrderInfo
        Assert.Equal(5, order.GratuityAmount.Value, 2)
        Assert.Equal(2, order.Tax1.Value + order.Tax2.Value, 2)
        Assert.Equal(27, order.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Async Function BarTabAtItsLimit_TakesNoMoreItems_AndOneBelowItsAmountShowsNoLimit() As Task
        Dim entry = Screen({Line(1, 20)})
        entry.RegularMenuItems = New List(Of RegularMenu) From {New RegularMenu With {.RegularItemId = 9, .ItemName = "Soda", .Price = 0, .TaxRateId = 1S}}
        entry.CurrentOrderInfo.BarTabId = 3
        entry.CurrentOrderInfo.BarTab = New BarTab With {.BarTabId = 3, .Amount = 20}

        Assert.False(Await entry.AddRegularMenuItemAsync(9))
        Assert.True(entry.BarTabOverLimitVisible)
        Assert.Single(entry.GuestCheckList(0).OrderItems)

        entry.BarTabOverLimitVisible = False
        entry.CurrentOrderInfo.BarTab.Amount = 30
        Await entry.AddRegularMenuItemAsync(9)
        Assert.False(entry.BarTabOverLimitVisible)
    End Function

End Class
