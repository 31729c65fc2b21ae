' Exercises the desktop seating chart through the shared screen references against the running
' data service. Each test sets the current user and the main window's visibility flags first. It
' then acts on the chart through its commands or a SetPermissionAndLoadRoom message. Finally it
' checks which screens are visible, the order held by order entry, or the table data the chart
' shows. Saves and screen changes that finish later are awaited with Until.
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The desktop seating chart: Manage Tables opens it so that a tapped table takes a status and
''' starts no order; opened for a new order, a free table starts the order there in order entry
''' and an occupied one shows its orders; the designer shows every room button; the waiting list
''' opens over the chart.
''' </summary>
<Collection("Desktop")>
Public Class SeatingChartDesignerViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function ManageTables_ATappedTableTakesAStatusAndStartsNoOrder() As Task
        ' The user has table management without override. Order entry is hidden first so that its
        ' staying hidden after the tap means something.
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = New Permission With {.AllowTableManagement = True, .AllowOverride = False}}
        Dim main = ServiceReferences.MainWindowRef()
        main.OrderEntryVisible = False
        ' The chart is opened the way the transaction button opens it, and it becomes visible only
        ' later, hence the wait.
        Call New TransactionButtonsViewModel().MainButtonCommand.Execute(PosExtensions.ButtonId.ManageTables)
        Await Until(Function() main.SeatingChartVisible)
        Dim chart = ServiceReferences.SeatingChartRef()

        ' Table ids are passed as strings; in this mode the tap shows the status keys instead of
        ' starting an order.
        Await chart.TableSelectedCommand.ExecuteAsync("5")
        Assert.True(chart.TableStatusKeyVisible)
        Assert.False(main.OrderEntryVisible)

        chart.TableStatusCommand.Execute(7)
        Await Until(Function() Service.Client.GetTableStatus(5).Result = 7)
    End Function

    <Fact>
    Public Async Function NewOrder_AFreeTableStartsTheOrderThereInOrderEntry() As Task
        ' The manager logged in, with the job's permissions.
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = (Await Service.Client.Permissions()).Single(Function(p) p.PermissionId = 1)}
        Dim entry = ServiceReferences.OrderEntryRef()
        ' Order entry is set up before the chart hands it the new order.
        Await entry.InitialSetup()
        Dim chart = ServiceReferences.SeatingChartRef()
        ' What the desktop window sends when an order type with rooms (Dine In) is chosen.
        WeakReferenceMessenger.Default.Send(New StandardMessages.SetPermissionAndLoadRoom With {.OrderTypeId = 1})

        Await chart.TableSelectedCommand.ExecuteAsync("4")

        Assert.True(ServiceReferences.MainWindowRef().OrderEntryVisible)
        Assert.False(ServiceReferences.MainWindowRef().SeatingChartVisible)
        ' The new order is not saved yet, so its id is 0, and it carries the tapped table 4 and
        ' order type 1.
        Assert.Equal(0, entry.CurrentOrderInfo.OrderId.GetValueOrDefault)
        Assert.Equal(4, entry.CurrentOrderInfo.SeatingChartId)
        Assert.Equal(1, entry.CurrentOrderInfo.OrderTypeId.GetValueOrDefault)
    End Function

    <Fact>
    Public Async Function NewOrder_AnOccupiedTableShowsItsOrdersAndStartsNone() As Task
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = (Await Service.Client.Permissions()).Single(Function(p) p.PermissionId = 1)}
        Dim orderIds As New List(Of Integer)
        ' Two saved orders of 2 guests each at table 3, with subtotals 10 and 5, give 2 orders, 4
        ' guests and a total of 15; the first one saved is the active order.
        For Each subtotal In {10, 5}
            Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 3, .Guests = 2, .Subtotal = subtotal, .Tax1 = 0, .CustomerName = "", .Notes = ""}
            orderIds.Add(Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail), .UserId = 1}))
        Next
        Dim main = ServiceReferences.MainWindowRef()
        main.OrderEntryVisible = False
        Dim chart = ServiceReferences.SeatingChartRef()
        WeakReferenceMessenger.Default.Send(New StandardMessages.SetPermissionAndLoadRoom With {.OrderTypeId = 1})

        Await chart.TableSelectedCommand.ExecuteAsync("3")

        Assert.False(main.OrderEntryVisible)
        Assert.True(chart.TableStatusVisible)
        Assert.False(chart.TableInUseVisible)
        Assert.Equal("2 ORDERS - 4 GUESTS", chart.SelectedTableInfo.OrderCountGuestCountText)
        Assert.Equal($"{chart.TT_TOTAL} {FormatCurrency(15)}", chart.SelectedTableInfo.OrdersTotalText)
        Assert.True(chart.TableInUseOrdersListVisible)
        Assert.Equal(orderIds(0), chart.SelectedTableActiveOrder.Order.OrderId)
    End Function

    <Fact>
    Public Sub Designer_ShowsEveryRoomButton_OutsideItOnlyTheRoomsThatExist()
        Dim chart = ServiceReferences.SeatingChartRef()
        ' Executing with 0 twice toggles edit mode on and then off. In edit mode every room button
        ' checked is shown; outside it, room 1 shows and room 2 is hidden.
        chart.SeatingChartSelectedCommand.Execute(0)
        Assert.True(chart.EditMode)
        Assert.True(chart.Room1ButtonVisible AndAlso chart.Room2ButtonVisible AndAlso chart.Room5ButtonVisible)

        chart.SeatingChartSelectedCommand.Execute(0)
        Assert.False(chart.EditMode)
        Assert.True(chart.Room1ButtonVisible)
        Assert.False(chart.Room2ButtonVisible)
        Assert.Equal("Main Room", chart.Room1ButtonText)
    End Sub

    <Fact>
    Public Async Function WaitingList_OpensOverTheChartWithTodaysWalkIns() As Task
        Dim chart = ServiceReferences.SeatingChartRef()
        ' The waiting-list entry is dated now, so it falls among today's walk-ins that the list
        ' shows.
        Await Service.Client.SaveReservation(New Reservation With {.FirstName = "", .LastName = "Walker", .ReservationType = Enums.ReservationType.WaitingList, .ReservationDate = Now, .TimeDateStamp = Now, .LastUpdated = Now, .Guests = 2, .Adults = 2})

        chart.MainButtonCommand.Execute("waitinglist")

        Dim list = ServiceReferences.ReservationsRef()
        Await Until(Function() list.ReservationsListFiltered IsNot Nothing AndAlso list.ReservationsListFiltered.Any(Function(x) x.LastName = "Walker"))
        Assert.True(chart.ReservationsVisible)
        Assert.Equal(list.TT_WAITINGLIST, list.HeaderText)
        ' The guest text joins the count and the TT_GUESTS text.
        Assert.Equal("2 " & list.TT_GUESTS, list.ReservationsListFiltered.Single(Function(x) x.LastName = "Walker").GuestsText)
    End Function

End Class
