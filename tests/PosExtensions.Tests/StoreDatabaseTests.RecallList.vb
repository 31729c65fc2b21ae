' Two helpers serve the whole partial class. One saves a single-line open order through order
' entry and returns its id. The other calls the orders list and keeps only the ids. The tests
' check for their own ids in those lists, so they still hold when other tests' orders are present.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The orders list's rules on the store database: the user's own or every
''' user's open orders, one order type, newest or oldest first, one order by number, and a
''' voided order leaving the list.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>
    ''' Each order is one Wings line at 8.99 with 0.72 tax, for the given user and order type.
    ''' </summary>
    Private Shared Async Function SaveOrder(userId As Integer, orderTypeId As Integer) As Task(Of Integer)
        Dim order As New Ticket With {.UserId = userId, .TerminalId = 1, .OrderTypeId = orderTypeId, .Guests = 1, .Subtotal = 8.99, .Tax1 = 0.72, .CustomerName = "", .Notes = ""}
        Dim wings As New TicketDetail With {.Qty = 1, .ItemName = "Wings", .PriceEach = 8.99, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 1, .GuestId = 1}
        Return Await OrderEntry.SaveOrder(order, New List(Of TicketDetail) From {wings}, False, 0, False, False, False, False, False)
    End Function

    ''' <summary>
    ''' The call passes through to GetOrders with the remaining filters at 0 or False. The
    ''' assertions below show that myOrders 0 means the user's own orders, myOrders 1 means every
    ''' user's, and orderType 0 means every type.
    ''' </summary>
    Private Shared Async Function ListedIds(myOrders As Integer, allowCrossEdit As Boolean, userId As Integer, orderType As Integer, orderAscending As Boolean, Optional orderId As Integer = 0) As Task(Of List(Of Integer))
        Dim orders = Await RecallList.GetOrders(orderId, 0, 0, myOrders, allowCrossEdit, userId, orderType, orderAscending, False, False, False, False)
        Return orders.Select(Function(x) x.OrderId).ToList()
    End Function

    <Fact>
    Public Async Function OrdersListShowsMineOrAllByTypeSortedAndOneByNumber() As Task
        ' The take-out order is saved first, so it is the older of the two in the sort checks.
        Dim managersTakeOut = Await SaveOrder(1, 2)
        Dim serversDineIn = Await SaveOrder(2, 1)

        Dim mine = Await ListedIds(0, True, 1, 0, True)
        Assert.Contains(managersTakeOut, mine)
        Assert.DoesNotContain(serversDineIn, mine)
        ' Without cross edit a user sees only his own orders, whatever he asks for.
        Assert.DoesNotContain(managersTakeOut, Await ListedIds(1, False, 2, 0, True))

        Dim newestFirst = Await ListedIds(1, True, 1, 0, False)
        Assert.True(newestFirst.IndexOf(serversDineIn) < newestFirst.IndexOf(managersTakeOut))
        Dim oldestFirst = Await ListedIds(1, True, 1, 0, True)
        Assert.True(oldestFirst.IndexOf(managersTakeOut) < oldestFirst.IndexOf(serversDineIn))

        Dim dineIn = Await ListedIds(1, True, 1, 1, True)
        Assert.Contains(serversDineIn, dineIn)
        Assert.DoesNotContain(managersTakeOut, dineIn)

        ' When an order number is given, the list holds that order alone.
        Assert.Equal({serversDineIn}, Await ListedIds(1, True, 1, 0, True, serversDineIn))
    End Function

    <Fact>
    Public Async Function AVoidedOrderLeavesTheOpenOrders() As Task
        Dim orderId = Await SaveOrder(1, 2)
        Assert.Contains(orderId, Await ListedIds(0, True, 1, 0, True))

        ' The second argument is the voiding user, read back below as VoidUserId 1.
        Assert.True(Await Manager.EndOfDay.ManagerEndOfDay.VoidOrder(orderId, 1))

        Assert.DoesNotContain(orderId, Await ListedIds(0, True, 1, 0, True))
        Using db As New AppDBContext()
            Dim ticket = db.Tickets.Single(Function(x) x.TicketId = orderId)
            Assert.True(ticket.Void)
            Assert.Equal(1, ticket.VoidUserId)
        End Using
    End Function

End Class
