Imports System.Net.Http
Imports DataService.Tests
Imports NormeVia
Imports Newtonsoft.Json.Linq

''' <summary>
''' The Uber Eats inbox against the Uber Eats order service: an offered order is accepted and
''' becomes a POS order of the menu item it names; one is denied with a reason; an accepted one is
''' marked ready, has its price adjusted and an item reported out of stock.
''' </summary>
<Collection("Desktop")>
Public Class UberEatsViewModelTests
    Inherits DesktopStore
    Implements IClassFixture(Of UberEatsViewModelTests.OrderService)

    ''' <summary>
    ''' The fixture instance shared by every test in this class, set once by the constructor.
    ''' </summary>
    Private ReadOnly Orders As OrderService

    ''' <summary>
    ''' The Uber Eats order service stand-in (stubs/UberEats) for one test class, at the address of the
    ''' data service's setting WELSANEX_UBEREATS_URL.
    ''' </summary>
    Public Class OrderService
        Implements IAsyncLifetime

        ''' <summary>
        ''' The stub's host, kept so DisposeAsync can stop it.
        ''' </summary>
        Private _service As Microsoft.AspNetCore.Builder.WebApplication
        Public Address As String

        ''' <summary>
        ''' The service is started before its address is published in WELSANEX_UBEREATS_URL, so
        ''' nothing is pointed at a port that is not yet listening.
        ''' </summary>
        Public Async Function InitializeAsync() As Task Implements IAsyncLifetime.InitializeAsync
            Dim port = DesktopStore.FreePort()
            _service = Global.UberEats.UberEatsService.Build({"--UberEats:Port=" & port})
            Await _service.StartAsync()
            Address = "http://127.0.0.1:" & port & "/"
            Environment.SetEnvironmentVariable("WELSANEX_UBEREATS_URL", Address)
        End Function

        ''' <summary>
        ''' Clears the variable before stopping the service, so later tests do not inherit this
        ''' address.
        ''' </summary>
        Public Async Function DisposeAsync() As Task Implements IAsyncLifetime.DisposeAsync
            Environment.SetEnvironmentVariable("WELSANEX_UBEREATS_URL", Nothing)
            Await _service.StopAsync()
        End Function

        ''' <summary>What the service holds of the order.</summary>
        Public Async Function Order(id As String) As Task(Of JObject)
            Using http As New HttpClient()
                Return CType(JObject.Parse(Await http.GetStringAsync(Address & "orders/" & id))("order"), JObject)
            End Using
        End Function
    End Class

    Public Sub New(service As RunningDataService, orders As OrderService)
        MyBase.New(service)
        Me.Orders = orders
    End Sub

    ''' <summary>The inbox with its reason lists filled (its public InitialSetup, which nothing in NormeVia calls).</summary>
    Private Shared Async Function OpenInbox() As Task(Of UberEatsViewModel)
        Dim screen = Await Open(Function() New UberEatsViewModel())
        screen.InitialSetup()
        Return screen
    End Function

    ''' <summary>A customer's order of two burgers from the Uber Eats app, as the inbox lists it.</summary>
    Private Async Function Placed(inbox As UberEatsViewModel, customer As String) As Task(Of PosExtensions.UberEats.Models.UberEatsOrdersListInfo.Datum)
        ' One cart line of quantity 2 with cart_item_id c1. Its gross_amount is the source of the
        ' 24.00 subtotal that acceptance is expected to save.
        Dim placedOrder = "{""status"":""ACTIVE"",""fulfillment_type"":""PICKUP"",""store"":{""id"":""s1"",""name"":""Sample Store""},""customers"":[{""name"":{""display_name"":""" & customer & """}}]," &
            """carts"":[{""items"":[{""id"":""i3"",""cart_item_id"":""c1"",""title"":""Burger"",""quantity"":{""amount"":2,""unit"":""PIECE""},""gross_amount"":{""amount_e5"":2400000}}]}]}"
        Using http As New HttpClient()
            Dim answer = Await http.PostAsync(Orders.Address & "orders", New StringContent(placedOrder, Text.Encoding.UTF8, "application/json"))
            answer.EnsureSuccessStatusCode()
        End Using
        ' The posted order appears only after a refresh, and the wait covers the inbox loading it.
        inbox.MainButtonCommand.Execute("refresh")
        Await Until(Function() inbox.Orders IsNot Nothing AndAlso inbox.Orders.Any(Function(x) x.CustomerName = customer))
        ' Single by customer name picks this test's order among the others held by the shared
        ' service.
        Return inbox.Orders.Single(Function(x) x.CustomerName = customer)
    End Function

    ''' <summary>Accepts the order as its Accept button and confirmation do.</summary>
    Private Shared Async Function Accept(inbox As UberEatsViewModel, id As String) As Task
        ' The confirmation is opened for the order id first, and the confirm key then acts on that
        ' order.
        inbox.ShowAcceptOrderConfirmationCommand.Execute(id)
        inbox.MainButtonCommand.Execute("acceptorderconfirm")
        Await Until(Function() inbox.Orders.Any(Function(x) x.id = id AndAlso x.state = "ACCEPTED"))
    End Function

    <Fact>
    Public Async Function OfferedOrder_IsAcceptedAndSavedAsAPosOrder() As Task
        Dim inbox = Await OpenInbox()
        Dim offered = Await Placed(inbox, "Uma E.")
        Assert.True(offered.AcceptOrderButtonVisible)

        Await Accept(inbox, offered.id)
        ' Accepted orders are found in Tickets by notes of UBER EATS followed by the order's
        ' display id.
        Dim notes = "UBER EATS " & offered.display_id
        Await Until(Function() CInt(Scalar("Select Count(*) From Tickets Where Notes = @p0", notes)) = 1)
        Assert.Equal(24.0, CDbl(Scalar("Select Subtotal From Tickets Where Notes = @p0", notes)), 2)
        Assert.Equal("Uma E.", CStr(Scalar("Select CustomerName From Tickets Where Notes = @p0", notes)))
        ' The cart names the menu's Burger (item 3, tax rate 1 at 8%): that item, taxed.
        Assert.Equal(1.92, CDbl(Scalar("Select Tax1 From Tickets Where Notes = @p0", notes)), 2)
        ' ItemTypeId 1 selects the regular item line.
        Assert.Equal(3, CInt(Scalar("Select d.ItemId From TicketDetails d Join Tickets t On t.TicketId = d.TicketId Where t.Notes = @p0 And d.ItemTypeId = 1", notes)))
    End Function

    <Fact>
    Public Async Function OfferedOrder_IsDeniedWithTheReasonPicked() As Task
        Dim inbox = Await OpenInbox()
        Dim offered = Await Placed(inbox, "Dan Y.")

        ' The order of calls matters: open the cancel confirmation for the order, pick the reason,
        ' then confirm.
        inbox.ShowCancelOrderConfirmationCommand.Execute(offered.id)
        inbox.CancelReasonCommand.Execute("KITCHEN_CLOSED")
        inbox.MainButtonCommand.Execute("cancelorderconfirm")
        Await Until(Function() inbox.Orders.Any(Function(x) x.id = offered.id AndAlso x.state = "FAILED"))
        ' The service records the reason, and the dialog is closed afterwards.
        Assert.Equal("KITCHEN_CLOSED", CStr((Await Orders.Order(offered.id))("cancel_reason")))
        Assert.False(inbox.CancelOrderConfirmationVisible)
    End Function

    <Fact>
    Public Async Function AcceptedOrder_IsMarkedReady() As Task
        Dim inbox = Await OpenInbox()
        Dim order = Await Placed(inbox, "Rea D.")
        Await Accept(inbox, order.id)

        inbox.ShowMarkOrderReadyConfirmationCommand.Execute(order.id)
        inbox.MainButtonCommand.Execute("markorderreadyconfirm")
        ' The wait is on the service until the order is HANDED_OFF, and a refresh then brings that
        ' state into the inbox, where the ready button is hidden.
        Await Until(Function() CStr(Orders.Order(order.id).Result("state")) = "HANDED_OFF")
        inbox.MainButtonCommand.Execute("refresh")
        Await Until(Function() inbox.Orders.Any(Function(x) x.id = order.id AndAlso x.state = "HANDED_OFF" AndAlso Not x.MarkOrderReadyButtonVisible))
    End Function

    <Fact>
    Public Async Function AcceptedOrder_HasItsPriceAdjustedWithTheStoresTax() As Task
        Dim inbox = Await OpenInbox()
        Dim order = Await Placed(inbox, "Pat A.")
        Await Accept(inbox, order.id)
        ' The summary is shown first so the adjustment applies to this order.
        inbox.ShowOrderSummaryCommand.Execute(order.id)

        inbox.MainButtonCommand.Execute("showadjustorderprice")
        inbox.AdjustOrderPriceReasonCommand.Execute("ITEM_SOLD_OUT")
        inbox.UberEatsAdjustPriceAmount = "5.50"
        inbox.MainButtonCommand.Execute("adjustorderpriceconfirm")
        Await Until(Function() Orders.Order(order.id).Result("price_adjustments") IsNot Nothing)
        Dim adjustment = Orders.Order(order.id).Result("price_adjustments")(0)
        Assert.Equal(5.5, CDbl(adjustment("amount")), 2)
        ' The tax rate sent is the store's 8%, which is not part of the entered amount.
        Assert.Equal(8.0, CDbl(adjustment("tax_rate")), 2)
        Assert.Equal("ITEM_SOLD_OUT", CStr(adjustment("reason")))
    End Function

    <Fact>
    Public Async Function ItemOutOfStock_AsksTheCustomer() As Task
        Dim inbox = Await OpenInbox()
        Dim order = Await Placed(inbox, "Otto S.")
        Await Accept(inbox, order.id)

        inbox.ShowManageOrderCommand.Execute(order.id)
        Await Until(Function() inbox.ManageOrderVisible)
        ' The notify button stays disabled until an item is marked. c1 is the cart_item_id posted
        ' by Placed.
        Assert.False(inbox.OutOfStockNotifyCustomerButtonEnabled)
        inbox.ItemOutOfStockCommand.Execute("c1")
        Assert.True(inbox.OutOfStockNotifyCustomerButtonEnabled)
        inbox.MainButtonCommand.Execute("outofstocknotifycustomer")
        Await Until(Function() Orders.Order(order.id).Result("fulfillment_issues") IsNot Nothing)
        Dim issue = Orders.Order(order.id).Result("fulfillment_issues")(0)
        Assert.Equal("OUT_OF_ITEM", CStr(issue("issue_type")))
        Assert.Equal("ASK_CUSTOMER", CStr(issue("action_type")))
        ' The issue reports the cart line's quantity of 2.
        Assert.Equal(2, CInt(issue("root_item")("quantity")("amount")))
    End Function

End Class
