' Seeds inventory items and received lots through raw SQL, then checks how the inventory helpers
' take and give back stock. It also checks how the count report writes item names and how geocoded
' coordinates are formatted. InventorySql runs one statement, InventoryItemWithLot builds an item
' and one lot on it, and QtyRemaining sums what is left over all of an item's lots. Two cases
' switch the current culture to German, whose decimal separator is a comma, and restore it in
' Finally.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports LormeTia
Imports PosExtensions
Imports PosExtensions.InventoryModule

''' <summary>
''' The inventory rules on the store database: what a sale takes from the received lots and what a
''' removed item gives back; the count report's rows; and the coordinates a delivery address is
''' stored with.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>Runs one statement; an Insert may end in a Select of the new id, which is returned.</summary>
    Private Shared Async Function InventorySql(sql As String) As Task(Of Integer)
        Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                Dim value = Await cmd.ExecuteScalarAsync()
                ' A statement without a trailing Select gives Nothing, returned as 0.
                Return If(value Is Nothing OrElse IsDBNull(value), 0, CInt(value))
            End Using
        End Using
    End Function

    Private Shared Async Function InventoryItemWithLot(name As String, qtyReceived As Double, qtyRemaining As Double) As Task(Of Integer)
        ' SCOPE_IDENTITY in the same batch returns the new item's id.
        Dim itemId = Await InventorySql("Insert Into Inventory (ItemName, InventoryUnitId) Values ('" & name & "', 1); Select Cast(SCOPE_IDENTITY() As Int)")
        ' Str always writes a point as the decimal separator, so the quantities stay valid SQL
        ' under any culture.
        Await InventorySql("Insert Into InventoryReceived (InventoryItemId, QtyReceived, QtyRemaining, UnitCost, UserId, SupplierId, TimeDateStamp, InvoiceNumber) Values (" &
                           itemId & ", " & Str(qtyReceived) & ", " & Str(qtyRemaining) & ", 1, 1, 0, GetDate(), 'T1')")
        Return itemId
    End Function

    Private Shared Async Function QtyRemaining(inventoryItemId As Integer) As Task(Of Double)
        Using db As New AppDBContext()
            ' The sum over the nullable column may be Nothing when the item has no lot;
            ' GetValueOrDefault turns that into 0.
            Return db.InventoryReceived.Where(Function(x) x.InventoryItemId = inventoryItemId).Sum(Function(x) x.QtyRemaining).GetValueOrDefault
        End Using
    End Function

    <Fact>
    Public Async Function EveryIngredientOfEveryLineIsTakenFromStock_WhenMoreThanTwentyRowsWait() As Task
        ' A burger of three ingredients, seven times on one order: 21 ingredient rows.
        Const burgerId As Integer = 7001
        ' Each of the three ingredients gets 100 in stock and is assigned once per burger, so
        ' seven burgers should leave 93 of each.
        Dim ingredients As New List(Of Integer)
        For Each name In {"Bun", "Patty", "Cheese"}
            Dim itemId = Await InventoryItemWithLot(name, 100, 100)
            ingredients.Add(itemId)
            ' Assigns one unit of this ingredient to the regular item 7001.
            Await InventorySql("Insert Into InventoryItemAssignments (ItemTypeId, ItemId, Quantity, InventoryId) Values (" & CInt(Enums.eItemTypeId.RegularItem) & ", " & burgerId & ", 1, " & itemId & ")")
        Next
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 7, .Tax1 = 0, .CustomerName = "", .Notes = ""}
        ' Seven lines of one burger each, rather than one line of seven, give the 21 separate
        ' ingredient rows.
        Dim lines = Enumerable.Range(1, 7).Select(Function(i) New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 1, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = burgerId, .GuestId = 1, .InventoryAdjust = 1}).ToList()
        Assert.True(Await OrderEntry.SaveOrder(order, lines, False, 0, False, False, False, False, False) > 0)

        Dim usage As New InventoryUpdateUsage()
        ' Two passes are run; the expected 93 means every row is taken exactly once, with none
        ' left behind after the first pass and none taken again in the second.
        Await usage.UpdateUsage()
        Await usage.UpdateUsage()

        For Each itemId In ingredients
            ' 100 received minus 7 used, compared to six decimal places.
            Assert.Equal(93, Await QtyRemaining(itemId), 6)
        Next
    End Function

    <Fact>
    Public Async Function AReturnedFractionGoesBackToTheLot_WhereTheDecimalSeparatorIsAComma() As Task
        ' 10 received and 7.5 remaining, so 2.5 has been used.
        Dim itemId = Await InventoryItemWithLot("Ham", 10, 7.5)
        Const ticketDetailsId As Integer = 880001
        ' Records the 2.5 used against the order line, matching what is missing from the lot.
        Await InventorySql("Insert Into InventoryUsage (InventoryItemId, TicketDetailsId, QtyUsed, Cost, UserId, TimeStamp, Archived) Values (" & itemId & ", " & ticketDetailsId & ", 2.5, 2.5, 1, GetDate(), 0)")

        Dim culture = CultureInfo.CurrentCulture
        ' Under de-DE, 2.5 is written as 2,5, yet the return must still give back the full 2.5.
        CultureInfo.CurrentCulture = New CultureInfo("de-DE")
        Try
            Assert.True(Await InventoryHelpers.ReturnItemsToInventory(ticketDetailsId, False, 0))
        Finally
            CultureInfo.CurrentCulture = culture
        End Try

        ' 7.5 plus the 2.5 returned brings the lot back to the 10 received.
        Assert.Equal(10, Await QtyRemaining(itemId), 6)
    End Function

    <Fact>
    Public Async Function CoordinatesKeepAPointDecimal_WhereTheDecimalSeparatorIsAComma() As Task
        ' Binding to port 0 lets the system pick a free port, which is read and then released for
        ' the HTTP listener.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using google As New HttpListener()
            google.Prefixes.Add("http://127.0.0.1:" & port & "/")
            google.Start()
            ' Answers one request on a background task with a fixed geocoding JSON reply.
            Dim answer = Task.Run(Sub()
                                      Dim context = google.GetContext()
                                      Dim body = Text.Encoding.UTF8.GetBytes("{""status"":""OK"",""results"":[{""geometry"":{""location"":{""lat"":43.65,""lng"":-79.37}}}]}")
                                      context.Response.ContentType = "application/json"
                                      context.Response.OutputStream.Write(body, 0, body.Length)
                                      context.Response.Close()
                                  End Sub)
            ' Keeps the earlier value so Finally can put it back.
            Dim urlBefore = Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL")
            Dim culture = CultureInfo.CurrentCulture
            ' Points the geocoding call at the local listener rather than the public service.
            Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", "http://127.0.0.1:" & port)
            CultureInfo.CurrentCulture = New CultureInfo("de-DE")
            Try
                ' The two numbers are joined with a comma, so each must keep a decimal point even
                ' though the culture uses a comma.
                Assert.Equal("43.65,-79.37", _googleGeocode.GetCoordinates("1 Main St", New DeliveryMapSettings With {.GoogleMapsGeocodingApiKey = "key"}))
            Finally
                CultureInfo.CurrentCulture = culture
                Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", urlBefore)
            End Try
            ' Awaiting the responder raises any error it hit and ensures the request was served
            ' before the listener is disposed.
            Await answer
        End Using
    End Function

    <Fact>
    Public Async Function InventoryCountReportListsEachItem_WithItsNameHtmlEncoded() As Task
        ' The ampersand in the name must come out as &amp; in the report's HTML.
        Await InventoryItemWithLot("Salt & Pepper", 4, 4)

        ' The range is today only, which covers the lot stamped with GetDate.
        Dim html = Await InventoryHelpers.InventoryCountReport(Today, Today)

        Assert.Contains("<td>Salt &amp; Pepper</td>", html)
    End Function

End Class
