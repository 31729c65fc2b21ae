' Each test creates its own rows through the store database context or the order entry calls and
' runs one library call. It then opens a fresh context to read the stored values back, so the
' checks see what was saved rather than the objects it still holds. The sales mix test starts a
' local HTTP listener that answers a single request, so the upload has an endpoint to reach.
Imports LormeTia
Imports LormeTia.QuickBooksOdbc
Imports LormeTia.QuickBooksOdbc.DTO
Imports PosExtensions

''' <summary>
''' Orders, receipt templates and QuickBooks bill lines on the store database: a combined order
''' saves its tip, a template made the default stays and is the only default, and a second bill
''' line for a known item keeps the item's counted stock; the sales mix upload marks sent the
''' orders it sent and no other; and an even split takes the rounding gap of the total off the
''' subtotal.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function ACombinedOrderSavesItsTipLineThatHasNoItemStatus() As Task
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .Guests = 1, .Subtotal = 0, .CustomerName = "", .Notes = ""}
        Dim tip As New TicketDetail With {.Qty = 1, .ItemName = "Tip", .PriceEach = 2.5, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.Tip, .ItemId = 0, .GuestId = 1}
        ' The final argument is True only in this SaveOrder call among these tests, and the order
        ' carries nothing but a tip line with item id 0.
        Dim orderId = Await OrderEntry.SaveOrder(order, New List(Of TicketDetail) From {tip}, False, 0, False, False, False, False, True)
        Assert.True(orderId > 0)

        Using db As New AppDBContext()
            Dim saved = db.TicketDetails.Single(Function(x) x.TicketId = orderId)
            Assert.Equal("Tip", saved.ItemName)
            ' GetValueOrDefault turns a missing status into 0, so this passes only when the saved
            ' tip line was given status 1.
            Assert.Equal(1, saved.ItemStatusID.GetValueOrDefault)
        End Using
    End Function

    <Fact>
    Public Async Function AReceiptTemplateMadeTheDefaultStaysAndIsTheOnlyDefault() As Task
        Dim first As New LormeTia.ReceiptTemplate With {.Name = "Counter", .Template = "Thank you", .IsDefault = True}
        Dim second As New LormeTia.ReceiptTemplate With {.Name = "Patio", .Template = "See you soon"}
        ' UpdateReceiptTemplate returns the stored id, and writing it back lets the later calls
        ' address each template.
        first.Id = Await ReceiptTemplateHelpers.UpdateReceiptTemplate(first)
        second.Id = Await ReceiptTemplateHelpers.UpdateReceiptTemplate(second)

        ' The first template was saved as the default, so this call must move the flag, not add a
        ' second one.
        Assert.True(Await ReceiptTemplateHelpers.SetDefaultReceiptTemplate(second))

        ' Both templates are read back, so the test also checks that the old default was cleared.
        Assert.True((Await ReceiptTemplateHelpers.GetReceiptTemplate(second.Id)).IsDefault)
        Assert.False((Await ReceiptTemplateHelpers.GetReceiptTemplate(first.Id)).IsDefault)
    End Function

    <Fact>
    Public Async Function ASecondBillLineForAKnownItemKeepsItsCountedStock() As Task
        Dim item As New ItemInventory With {.Id = "QB-ITEM-1", .Name = "Flour", .ParentName = "Dry goods", .BarCode = "400100", .ReorderPoint = 5, .Max = 50}
        Dim vendor As New Vendor With {.Id = "QB-VENDOR-1", .Name = "Mill"}
        Dim line As New BillLineItem With {.Id = "QB-LINE-1", .BillId = "QB-BILL-1", .Quantity = 10, .Cost = 2, .Amount = 20, .UnitOfMeasure = "Bag", .InventorySiteName = "Store room"}
        Assert.True(Await Global.PosExtensions.QuickBooksOdbc.SaveQuickBooksInventoryReceived(New SaveInventoryReceivedDTO With {.BillLineItem = line, .ItemInventory = item, .Vendor = vendor}))

        Using db As New AppDBContext()
            ' The saved inventory row is found by ItemNotes holding the QuickBooks item id, then
            ' given a counted stock of 12 and a case cost of 18.
            Dim stored = db.InventoryItems.Single(Function(x) x.ItemNotes = "QB-ITEM-1")
            stored.CurrentQuantityActual = 12
            stored.CaseCost = 18
            Await db.SaveChangesAsync()
        End Using

        ' Only the line id changes, so the second save is a new bill line for the same item and
        ' vendor.
        line.Id = "QB-LINE-2"
        Assert.True(Await Global.PosExtensions.QuickBooksOdbc.SaveQuickBooksInventoryReceived(New SaveInventoryReceivedDTO With {.BillLineItem = line, .ItemInventory = item, .Vendor = vendor}))

        Using db As New AppDBContext()
            Dim stored = db.InventoryItems.Single(Function(x) x.ItemNotes = "QB-ITEM-1")
            ' The counted 12 and 18 outlast the second bill line, and the name stays Flour.
            Assert.Equal(12.0, stored.CurrentQuantityActual.GetValueOrDefault)
            Assert.Equal(18.0, stored.CaseCost.GetValueOrDefault)
            Assert.Equal("Flour", stored.ItemName)
        End Using
    End Function

    <Fact>
    Public Async Function SalesMixUploadMarksSentExactlyTheOrdersItSent() As Task
        ' Three settled orders in a row, of two lines, one line and one line; the middle one voided.
        Dim orderIds As New List(Of Integer)
        For Each lineCount In {2, 1, 1}
            Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .Guests = 1, .Subtotal = lineCount, .Tax1 = 0, .CustomerName = "", .Notes = ""}
            Dim lines = Enumerable.Range(1, lineCount).Select(Function(i) New TicketDetail With {.Qty = 1, .ItemName = "Soda", .PriceEach = 1, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 1, .GuestId = 1}).ToList()
            orderIds.Add(Await OrderEntry.SaveOrder(order, lines, False, 0, False, False, False, False, False))
            ' Void is True only when the list holds two ids, so just the middle order is voided;
            ' all three are settled with SRMStatus set to 0.
            Await AccountSql("Update Tickets Set Settled = 1, SRMStatus = 0, Void = @p0 Where TicketId = @p1", orderIds.Count = 2, orderIds.Last())
        Next
        ' Binding to port 0 lets the system pick a free port, which is released at once so the
        ' HTTP listener can claim it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Using service As New Net.HttpListener()
            service.Prefixes.Add("http://127.0.0.1:" & port & "/")
            service.Start()
            ' GetContext blocks until one request arrives and then closes an empty response, so
            ' the awaited task finishes only if the upload called the endpoint.
            Dim answer = Task.Run(Sub() service.GetContext().Response.Close())

            Assert.Equal("", Await CogsWell.UploadSalesMix("token", "http://127.0.0.1:" & port & "/", orderIds(0)))
            Await answer
        End Using

        Using db As New AppDBContext()
            ' Expected 1, 0, 1: the two settled orders are marked sent, and the voided middle one
            ' keeps the 0 set above.
            Assert.Equal({1, 0, 1}, orderIds.Select(Function(id) db.Tickets.Find(id).SRMStatus.GetValueOrDefault))
        End Using
    End Function

    <Fact>
    Public Async Function AnEvenSplitTakesTheRoundingGapOfTheTotalOffTheSubtotal() As Task
        ' 20.00 + 1.65 tax - 1.00 discount = 20.65, three shares of 6.88 make 20.64.
        Dim ticket As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .Guests = 3, .Subtotal = 20, .Tax1 = 1.65, .Tax2 = 0, .Tax3 = 0, .Discount = 1,
                                       .SurchargeAmount = 0, .DeliveryCharge = 0, .GratuityAmount = 0, .CustomerName = "", .Notes = ""}
        Using db As New AppDBContext()
            db.Tickets.Add(ticket)
            ' The ticket is added straight through the context, so it has no lines, and it gets
            ' its TicketId on save.
            Await db.SaveChangesAsync()
        End Using

        Assert.True(Await OrderEntry.SplitEven(ticket.TicketId, 3, False, 2))

        Using db As New AppDBContext()
            Dim saved = db.Tickets.Find(ticket.TicketId)
            Assert.Equal(3, saved.Split.GetValueOrDefault)
            ' The 0.01 between 20.65 and 20.64 comes off the 20.00 subtotal, giving 19.99,
            ' compared to two decimal places.
            Assert.Equal(19.99, saved.Subtotal.GetValueOrDefault, 2)
        End Using
    End Function

End Class
