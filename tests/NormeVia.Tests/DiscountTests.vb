' Exercises the order entry screen's discount commands on orders built in memory, with no server.
' Press feeds a sequence of keys: FIXED and PERCENT become the guest check's one-time discount
' buttons, and every other string goes to the discount number pad. The listed-discount tests put a
' hand-built discount in DiscountsAllList, add it by its id, and remove an entry by its
' CurrentDiscountGuid. Each test then reads the figures back from CurrentOrderInfo, the lines and
' the discount list.
Imports System.Collections.ObjectModel
Imports LormeTia

''' <summary>
''' The discount arithmetic of the order entry screen with no server: a one-time fixed amount
''' comes off the total after tax, a one-time percentage comes off each line before tax, the
''' number pad refuses an amount above the order total or 100%, and a listed percentage discount
''' is taken on the subtotal less the lines excluded from discounts.
''' </summary>
Public Class DiscountTests

    ''' <summary>
    ''' The guest check buttons are awaited, while the pad keys run through a command. This order of
    ''' keys is kept exactly, so digits typed after FIXED or PERCENT go into that discount's entry.
    ''' </summary>
    Private Shared Async Function Press(entry As ViewModels.OrderEntry.OrderEntryViewModel, ParamArray buttons As String()) As Task
        For Each button In buttons
            Select Case button
                Case "FIXED" : Await entry.GuestCheckButtonClicked("DISCOUNTONETIMEFIXED")
                Case "PERCENT" : Await entry.GuestCheckButtonClicked("DISCOUNTONETIMEPERCENTAGE")
                Case Else : entry.DiscountNumberPadButtonCommand.Execute(button)
            End Select
        Next
    End Function

    <Fact>
    Public Async Function OneTimeFixed_ComesOffTheTotalAfterTax() As Task
        Dim entry = Screen({Line(1, 20)})

        ' The digits 5, 0, 0 give an entry of 5.00, and the "100" key adds it. After adding, the
        ' entry text is cleared, as the last assertion checks.
        Await Press(entry, "FIXED", "5", "0", "0", "100")

        Dim order = entry.CurrentOrderInfo
        Assert.Equal(5, order.Discount.Value, 2)
        Assert.Equal(20, order.Subtotal.Value, 2)
        Assert.Equal(1.6, order.Tax1.Value, 2)
        Assert.Equal(17, order.OrderTotal.Value, 2)
        Assert.Equal("", entry.DiscountAmountText)
    End Function

    <Fact>
    Public Async Function OneTimePercentage_ComesOffEachLineBeforeTax() As Task
        Dim first = Line(2, 5, 1.5)
        Dim second = Line(1, 7)
        Dim entry = Screen({first}, {second})

        Await Press(entry, "PERCENT", "1", "0", "100")

        Dim order = entry.CurrentOrderInfo
        ' The cuts are a tenth of each line: 1.3 and 0.7, together 2. They are kept on the lines,
        ' so the order's own Discount stays 0.
        Assert.Equal(1.3, first.PreTaxDiscountAmount, 2)
        Assert.Equal(0.7, second.PreTaxDiscountAmount, 2)
        Assert.Equal(0, order.Discount.Value)
        Assert.Equal(18, order.Subtotal.Value, 2)
        Assert.Equal(1.44, order.Tax1.Value, 2)
        Assert.Equal(19.8, order.OrderTotal.Value, 2)
    End Function

    <Theory>
    <InlineData("FIXED", "2,5,0,0")>
    <InlineData("PERCENT", "1,0,1")>
    Public Async Function EntryAboveTheLimit_IsCleared_AndAddingNothingShowsTheError(method As String, digits As String) As Task
        Dim entry = Screen({Line(1, 20)})
        Await Press(entry, method)

        ' The fixed entry 2, 5, 0, 0 is 25.00, above the order total of 22; the percent entry 1,
        ' 0, 1 is 101, above 100. In either case the entry is cleared as soon as it passes the
        ' limit.
        Await Press(entry, digits.Split(","c))
        Assert.Equal("", entry.DiscountAmountText)

        ' Adding with an empty entry shows the error, adds no discount and leaves the total at 22.
        Await Press(entry, "100")
        Assert.True(entry.DiscountErrorVisible)
        Assert.Equal(0, entry.DiscountsCurrentList.Count)
        Assert.Equal(22, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Function

    <Fact>
    Public Sub ListedPercentage_IsTakenOnTheSubtotalLessExcludedLines_AndRemovable()
        Dim excluded = Line(1, 10)
        excluded.ExcludeFromDiscounts = True
        Dim entry = Screen({Line(1, 40), excluded})
        entry.DiscountsAllList = New ObservableCollection(Of Discount) From {
            New Discount With {.DiscountId = 7, .DiscountName = "TEN OFF", .Calculation = 1, .Amount = 10, .PreTax = False,
                .MenuItemAssignment = False, .AllowOtherDiscounts = True, .IdenticalDiscountsPerTicket = 1, .Disable = False,
                .StartDate = Today, .EndDate = Today, .RestrictTime = False, .OrderMinimum = 0, .OrderTypeId = 0, .ExcludeBarItems = False,
                .Day1 = True, .Day2 = True, .Day3 = True, .Day4 = True, .Day5 = True, .Day6 = True, .Day7 = True}}

        ' Calculation 1 with Amount 10 is taken as ten percent of the 40 line alone, since the 10
        ' line is excluded, which gives the Discount of 4.
        entry.DiscountAddCommand.Execute(7)

        Dim order = entry.CurrentOrderInfo
        Assert.Equal(4, order.Discount.Value, 2)
        Assert.Equal(4, order.Tax1.Value, 2)
        Assert.Equal(51, order.OrderTotal.Value, 2)

        ' Removing the only entry by its guid restores the total from 51 to 55, the 4 taken off
        ' above.
        entry.DiscountRemoveCommand.Execute(entry.DiscountsCurrentList(0).CurrentDiscountGuid)
        Assert.Equal(0, entry.CurrentOrderInfo.Discount.Value)
        Assert.Equal(55, entry.CurrentOrderInfo.OrderTotal.Value, 2)
    End Sub

    <Fact>
    Public Sub ListedDiscountWithATimeWindow_IsRefusedOutsideIt()
        Dim entry = Screen({Line(1, 40)})
        entry.DiscountsAllList = New ObservableCollection(Of Discount) From {
            New Discount With {.DiscountId = 8, .DiscountName = "LUNCH", .Calculation = 1, .Amount = 10, .PreTax = False,
                .MenuItemAssignment = False, .AllowOtherDiscounts = True, .IdenticalDiscountsPerTicket = 1, .Disable = False,
                .StartDate = Today, .EndDate = Today, .RestrictTime = True, .StartTime = Now.AddHours(1), .EndTime = Now.AddHours(2),
                .OrderMinimum = 0, .OrderTypeId = 0, .ExcludeBarItems = False,
                .Day1 = True, .Day2 = True, .Day3 = True, .Day4 = True, .Day5 = True, .Day6 = True, .Day7 = True}}

        entry.DiscountAddCommand.Execute(8)

        Assert.Equal(0, entry.DiscountsCurrentList.Count)
        Assert.StartsWith("DISCOUNT ONLY VALID FROM ", entry.DiscountErrorDescription)
        Assert.Equal(0, entry.CurrentOrderInfo.Discount.GetValueOrDefault(), 2)
    End Sub

    <Fact>
    Public Sub ListedDiscountAddedTwice_IsTwoEntries_AndRemovingOneKeepsTheOther()
        Dim entry = Screen({Line(1, 40)})
        ' Calculation 0 takes Amount 2 as a fixed amount per entry, and
        ' IdenticalDiscountsPerTicket 2 allows this discount to be added twice.
        Dim listed = New Discount With {.DiscountId = 9, .DiscountName = "TWO OFF", .Calculation = 0, .Amount = 2, .PreTax = False,
                .MenuItemAssignment = False, .AllowOtherDiscounts = True, .IdenticalDiscountsPerTicket = 2, .Disable = False,
                .StartDate = Today, .EndDate = Today, .RestrictTime = False, .OrderMinimum = 0, .OrderTypeId = 0, .ExcludeBarItems = False,
                .Day1 = True, .Day2 = True, .Day3 = True, .Day4 = True, .Day5 = True, .Day6 = True, .Day7 = True}
        entry.DiscountsAllList = New ObservableCollection(Of Discount) From {listed}

        entry.DiscountAddCommand.Execute(9)
        entry.DiscountAddCommand.Execute(9)

        Assert.Equal(2, entry.DiscountsCurrentList.Count)
        ' Each added entry gets its own guid, so removing by the first one drops only that entry
        ' and leaves a discount of 2.
        Assert.NotEqual(entry.DiscountsCurrentList(0).CurrentDiscountGuid, entry.DiscountsCurrentList(1).CurrentDiscountGuid)
        Assert.Equal(4, entry.CurrentOrderInfo.Discount.Value, 2)

        entry.DiscountRemoveCommand.Execute(entry.DiscountsCurrentList(0).CurrentDiscountGuid)
        Assert.Equal(1, entry.DiscountsCurrentList.Count)
        Assert.Equal(2, entry.CurrentOrderInfo.Discount.Value, 2)
    End Sub

End Class
