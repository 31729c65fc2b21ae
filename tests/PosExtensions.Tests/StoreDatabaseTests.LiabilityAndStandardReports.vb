Imports LormeTia
Imports PosExtensions

''' <summary>
''' The server liability report, the remote display and the seating chart on the store database:
''' each payment type counted in the transactions total and one open orders footer, new display
''' entries flagged under an order type filter that asks for the current date, and a checked-in
''' order leaving its table free.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function LiabilityReportCountsEachPaymentTypeAndTotalsTheOpenOrdersOnce() As Task
        Dim userId As Integer
        Using db As New AppDBContext()
            Dim server As New User With {.FirstName = "Lia", .LastName = "Banks", .LoginId = 5511, .PermissionId = 2}
            db.Users.Add(server)
            Await db.SaveChangesAsync()
            userId = server.UserId
        End Using
        Dim paidId = Await SaveOrder(userId, 2)
        Await SaveOrder(userId, 2)
        Using db As New AppDBContext()
            ' One cash and one credit card payment on the first order.
            For Each transactionTypeId In {1, 2}
                db.Transactions.Add(New Transaction With {.TicketId = paidId, .TransactionTypeId = transactionTypeId, .Amount = 4, .AmountTendered = 4, .UserId = userId,
                                    .TerminalId = 1, .CashDrawerId = 1, .Void = False, .Archived = False, .DrawerReset = False, .DrawerResetId = 0,
                                    .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()})
            Next
            Await db.SaveChangesAsync()
        End Using

        Dim serverReport = Await New ServerLiabilityReport(New MiniReportHeaderText()).ServerLiabilityReportInfo(userId)
        Assert.Matches("   TOTAL \(2\) +8\.00", serverReport.Report)

        Dim allServersReport = Await New ServerLiabilityReport(New MiniReportHeaderText()).ServerLiabilityReportInfo(0)
        Assert.Equal(1, allServersReport.Report.Split("SEE OPEN ORDERS LOG").Length - 1)
    End Function

    <Fact>
    Public Async Function RemoteDisplayFlagsANewEntryBeforeAKnownOneUnderACurrentDateFilter() As Task
        ' Display 91, which no other case uses.
        For detailId = 1 To 2
            Assert.Equal(1, Await mAdo.SqlExecuteAsync("Insert Into RemoteDisplayLog (RemoteDisplayId, TicketId, Quantity, ItemName, Price, isBumped, isDeleted, ItemId, ItemTypeId, SendDateTime, GuestId, OrderTypeId, TicketDetailsId) " &
                                                     "Values (91, 9100, 1, 'Wings', 8.99, 0, 0, 1, 1, GETDATE(), 1, 1, " & detailId & ")"))
        Next
        Dim loaded = Await RemoteDisplay.RemoteDisplayLoadTickets(" And SendDateTime <= GetDate()", 91, New List(Of Integer))
        Dim lastId = loaded.RemoteDisplayLogEntries.Last().LogId

        Dim reloaded = Await RemoteDisplay.RemoteDisplayLoadTickets(" And SendDateTime <= GetDate()", 91, New List(Of Integer) From {lastId})

        Assert.Equal(2, reloaded.RemoteDisplayLogEntries.Count)
        Assert.True(reloaded.NewEntryAdded)
    End Function

    ''' <summary>A new table of room 1 with this caption, and the id of an open order of 7.00 and this tax saved at it.</summary>
    Private Shared Async Function OrderAtANewTable(caption As String, tax1 As Double) As Task(Of (TableId As Integer, OrderId As Integer))
        Dim tableId As Integer
        Using db As New AppDBContext()
            Dim table As New SeatingChartDetail With {.RoomID = 1, .TableCaption = caption, .MaximumGuests = 4, .StyleKey = "Table4"}
            db.SeatingChartDetails.Add(table)
            Await db.SaveChangesAsync()
            tableId = table.SeatingChartId
        End Using
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = tableId, .Guests = 1, .Subtotal = 7, .Tax1 = tax1, .CustomerName = "", .Notes = ""}
        Return (tableId, Await OrderEntry.SaveOrder(order, New List(Of TicketDetail), False, 0, False, False, False, False, False))
    End Function

    <Fact>
    Public Async Function ATableWithOnlyACheckedInOrderIsNotInUse() As Task
        Dim placed = Await OrderAtANewTable("91", 0)
        Dim tableId = placed.TableId, orderId = placed.OrderId
        Assert.Equal(orderId, Await OrderEntry.CheckInOrder(orderId))

        Assert.False(Await SeatingChartHelpers.GetTableInUse(tableId))
    End Function

End Class
