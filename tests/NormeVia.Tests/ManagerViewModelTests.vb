' Drives the manager screen's jobs through its bound commands: cash drops and drawer reset, end of
' day, employee banking and end shift, the mini report, manual event pricing and menu item
' counters. Each test seeds what it needs through the data service's client or through raw SQL
' with Scalar. It then presses buttons with MainButtonClickedCommand and the number-pad commands,
' waits on the screen's visibility flags, and checks both the view model and the database.
' DrawerOne reopens drawer 1's summary, and ServerOrders saves an unpaid order for user 2; both
' are shared setup.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The manager screen's jobs, driven through its commands as its view binds them, against the
''' data service and its database.
''' </summary>
<Collection("Desktop")>
Public Class ManagerViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>Cash drawers, then drawer 1 (the seed assigns drawers): its summary.</summary>
    Private Shared Async Function DrawerOne(manager As ManagerViewModel) As Task(Of CashDrawerResetInfo)
        ' The select panel must appear before DRAWERONERESET is pressed. The second wait needs
        ' that panel closed again, so ActiveCashDrawerInfo is read only after the screen has moved
        ' past selection.
        manager.MainButtonClickedCommand.Execute("CASHDRAWERS")
        Await Until(Function() manager.DrawerResetSelectDrawerVisible)
        manager.MainButtonClickedCommand.Execute("DRAWERONERESET")
        Await Until(Function() manager.CashDrawersVisible AndAlso Not manager.DrawerResetSelectDrawerVisible)
        Return manager.ActiveCashDrawerInfo
    End Function

    <Fact>
    Public Async Function CashDrop_IsRecordedAndTakenFromTheDrawerCount() As Task
        Dim manager = Await Open(Function() New ManagerViewModel())
        ' The count before the drop is taken here. Calling DrawerOne again afterwards reloads the
        ' summary for comparison.
        Dim before = (Await DrawerOne(manager)).CashInDrawer

        manager.MainButtonClickedCommand.Execute("CASHDROPS")
        Await Until(Function() manager.CashDropsVisible)
        ' Keys 2, 5, 0, 0 give 25.00 with two implied decimals, and the 100 key submits it; the
        ' wait below looks for that amount.
        For Each key In {"2", "5", "0", "0", "100"}
            manager.CashDropNumberPadButtonCommand.Execute(key)
        Next
        Await Until(Function() manager.CashDropsList.Any(Function(x) x.Amount = 25))

        ' The drop must come off the drawer count: with 100 in the drawer before, 75 is expected,
        ' compared to two decimal places.
        Assert.Equal(before - 25, (Await DrawerOne(manager)).CashInDrawer, 2)
    End Function

    <Fact>
    Public Async Function DrawerCountAndReset_LogsTheCountAndEmptiesTheDrawer() As Task
        Dim manager = Await Open(Function() New ManagerViewModel())
        ' A drop of 10 makes CashInDrawer differ from StartAmount, so the reset has something to
        ' take away.
        Await Service.Client.AddCashDrop(New CashDropInfo With {.UserId = 1, .CashDrawerId = 1, .Amount = 10, .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId()})
        Dim drawer = Await DrawerOne(manager)
        Assert.NotEqual(0, drawer.CashInDrawer - drawer.StartAmount)

        manager.MainButtonClickedCommand.Execute("RESETDRAWER")
        Await Until(Function() manager.CashDrawerCountVisible)
        ' This pad takes integers rather than strings. Keys 7, 5, 0, 0 give a count of 75.00, with
        ' 100 as the final key.
        For Each key In {7, 5, 0, 0, 100}
            manager.DrawerCountNumberPadButtonCommand.Execute(key)
        Next
        Assert.Equal(75, manager.ActiveCashDrawerInfo.DrawerCount, 2)
        manager.MainButtonClickedCommand.Execute("RESETDRAWERSAVECOUNT")
        ' After the count is saved, the screen goes back to drawer selection while the cash
        ' drawers panel stays shown.
        Await Until(Function() manager.CashDrawersVisible AndAlso manager.DrawerResetSelectDrawerVisible)

        ' The reset leaves drawer 1 at just its start amount, and a log whose text report names
        ' the reset is written.
        Assert.Equal(manager.CashDrawer1Info.StartAmount, manager.CashDrawer1Info.CashInDrawer, 2)
        Dim logs = Await Service.Client.GetDrawerResetLogs(0)
        Assert.Contains(logs, Function(x) x.TextReport.Contains("DRAWER RESET ID"))
    End Function

    <Fact>
    Public Async Function EndOfDay_ClosesTheBusinessDay() As Task
        ' The order is saved and then paid in cash for 10.8, its subtotal of 10 plus tax of 0.8,
        ' so end of day counts at least one settled order.
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 2})
        Dim toSettle = Await Service.Client.LoadOrderToSettle(orderId, False)
        Await Service.Client.SaveTransaction(Enums.PaymentMethods.Cash, 10.8, 20, 0, 0, toSettle, 1, False, False, 0, 0, 0)
        Dim manager = Await Open(Function() New ManagerViewModel())

        manager.MainButtonClickedCommand.Execute("ENDOFDAY")
        Await Until(Function() manager.EndOfDayVisible)
        ' This object is kept so the test can see that running end of day fills in its ID and puts
        ' a new EndOfDayInfo in its place.
        Dim day = manager.EndOfDayInfo
        Assert.True(day.OrdersSettledCount >= 1)
        Assert.True(day.EndOfDayButtonVisible)

        manager.MainButtonClickedCommand.Execute("RUNENDOFDAY")
        ' Both conditions are needed, because the new info must be loaded before its settled count
        ' of 0 is checked.
        Await Until(Function() day.EndOfDayID > 0 AndAlso manager.EndOfDayInfo IsNot day)
        Assert.Equal(0, manager.EndOfDayInfo.OrdersSettledCount)
    End Function

    ''' <summary>An order of the seeded server (user 2) that no payment covers yet: what the server owes.</summary>
    Private Async Function ServerOrders(price As Double) As Task(Of Integer)
        ' With no tax, the order adds exactly the price to what user 2 owes, so a price of 30
        ' makes the liability at least 30.
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = price, .Tax1 = 0, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = price, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Return Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 2})
    End Function

    <Fact>
    Public Async Function EmployeeBanking_DepositThenEndShift() As Task
        Dim orderId = Await ServerOrders(30)
        Dim manager = Await Open(Function() New ManagerViewModel())
        manager.MainButtonClickedCommand.Execute("EMPLOYEEBANKING")
        Await Until(Function() manager.EmployeeBankingVisible)
        Dim server = manager.EmployeeBankingList.Single(Function(x) x.User.UserId = 2)
        Assert.True(server.LiabilityReport.Liability >= 30)

        ' The deposit is keyed by the user's GUID. The pad's 2, 0, 0, 0 and then 100 enter a
        ' deposit of 20.
        manager.EmployeeBankingDepositCommand.Execute(server.UserGuid)
        For Each key In {"2", "0", "0", "0", "100"}
            manager.EmployeeBankDepositNumberPadCommand.Execute(key)
        Next
        Await Until(Function() manager.EmployeeBankDepositsList.Any(Function(x) x.UserId = 2 AndAlso x.Amount = 20))

        ' End shift first asks for confirmation, so EndShiftVisible is already true before
        ' ENDSHIFTCONFIRM is pressed.
        manager.EmployeeBankingEndShiftCommand.Execute(manager.EmployeeBankingList.Single(Function(x) x.User.UserId = 2).UserGuid)
        Assert.True(manager.EndShiftVisible)
        manager.MainButtonClickedCommand.Execute("ENDSHIFTCONFIRM")
        Await Until(Function() Not manager.EndShiftVisible AndAlso manager.EmployeeBankingVisible)
        ' The end shift log ties user 2's shift to manager 1.
        Assert.Contains(Await Service.Client.EndShiftLogsList(), Function(x) x.UserId = 2 AndAlso x.ManagerID = 1)
        ' The shift's open orders are marked closed out (type 2) and kept.
        Assert.Equal(1, CInt(Scalar("Select Count(*) From Tickets Where TicketId = @p0 And OrderType = 2 And Permanant = 1", orderId)))
    End Function

    <Fact>
    Public Async Function MiniReport_IsShownAndPrinted() As Task
        Dim manager = Await Open(Function() New ManagerViewModel())
        ' The report list is already filled when the screen opens, before REPORTS is pressed.
        Assert.NotEmpty(manager.ManagerReportsList)
        manager.MainButtonClickedCommand.Execute("REPORTS")
        Await Until(Function() manager.ReportsVisible)
        Assert.False(String.IsNullOrEmpty(manager.SelectedMiniReport.ReportText))

        manager.MainButtonClickedCommand.Execute("PRINTMINIREPORT")
        Dim paper = Await Printed("manager report")
        ' The last non-blank line of the report text is split on CR and LF and trimmed, and it
        ' must appear on the printed paper along with the store's name.
        Dim lastLine = manager.SelectedMiniReport.ReportText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Last(Function(x) x.Trim() <> "").Trim()
        Assert.Contains(lastLine, paper)
        Assert.Contains("Sample Store", paper)
    End Function

    <Fact>
    Public Async Function EventPricing_ManualEventIsSwitchedOn() As Task
        ' The manual event, shown on the manager screen, is seeded disabled, so switching it on
        ' shows as its Disable column going to 0.
        Scalar("Insert Into EventPricing (EventName, Disable, SpecialType, ShowOnManagerScreen, AddAmount) Values (@p0, 1, 0, 1, 1.5)", "HAPPY HOUR")
        Dim manager = Await Open(Function() New ManagerViewModel())
        manager.MainButtonClickedCommand.Execute("SHOWEVENTPRICING")
        Await Until(Function() manager.EventPricingVisible)
        Dim happyHour = manager.EventPricingManual.Single(Function(x) x.EventName = "HAPPY HOUR")

        manager.EventPriceManualCommand.Execute(happyHour)
        ' Once the event is on, the selected text names it and no disabled HAPPY HOUR row remains.
        Await Until(Function() manager.EventPricingSelectedText = "HAPPY HOUR")
        Assert.Equal(0, CInt(Scalar("Select Count(*) From EventPricing Where EventName = @p0 And Disable = 1", "HAPPY HOUR")))
    End Function

    <Fact>
    Public Async Function MenuItemCounters_AnItemAlreadyCountedIsNotOfferedForANewCounter() As Task
        ' Order entry's regular menu is filled before the manager opens, because the manager's
        ' sorted item list is checked against those items below.
        ServiceReferences.OrderEntryRef().RegularMenuItems = (Await Service.Client.RegularMenu(False)).ToList()
        ' Item 5 gets a counter starting at 12, so it must be left out of RegularMenuItemsSorted
        ' while item 3, which has no counter, stays in.
        Await Service.Client.UpdateMenuItemCounter(New MenuItemCounter With {.ItemId = 5, .StartQuantity = 12, .CurrentQuantity = 12})
        Dim manager = Await Open(Function() New ManagerViewModel())

        manager.MainButtonClickedCommand.Execute("SHOWMENUITEMCOUNTERS")
        Await Until(Function() manager.MenuItemCountersVisible)
        Assert.Equal("Soda", manager.MenuItemCounters.Single(Function(x) x.ItemId = 5).ItemName)
        Assert.DoesNotContain(manager.RegularMenuItemsSorted, Function(x) x.RegularItemId = 5)
        Assert.Contains(manager.RegularMenuItemsSorted, Function(x) x.RegularItemId = 3)
    End Function

End Class
