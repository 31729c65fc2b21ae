Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports DataService.Tests
Imports NormeVia

''' <summary>
''' The Uber Eats inbox against the Uber Eats order service stand-in (stubs/UberEats), which the
''' data service asks at the address of its setting: an offered order is accepted and becomes a
''' POS order.
''' </summary>
<Collection("Desktop")>
Public Class UberEatsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function OfferedOrder_IsAcceptedAndSavedAsAPosOrder() As Task
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim orderService = Global.UberEats.UberEatsService.Build({"--UberEats:Port=" & port})
        Await orderService.StartAsync()
        Environment.SetEnvironmentVariable("WELSANEX_UBEREATS_URL", "http://127.0.0.1:" & port & "/")
        Try
            ' A customer's order arrives from the Uber Eats app.
            Dim placed = "{""status"":""ACTIVE"",""fulfillment_type"":""PICKUP"",""store"":{""id"":""s1"",""name"":""Sample Store""},""customers"":[{""name"":{""display_name"":""Uma E.""}}]," &
                """carts"":[{""items"":[{""title"":""Burger"",""quantity"":{""amount"":2},""gross_amount"":{""amount_e5"":2400000}}]}]}"
            Using http As New HttpClient()
                Dim answer = Await http.PostAsync("http://127.0.0.1:" & port & "/orders", New StringContent(placed, Text.Encoding.UTF8, "application/json"))
                answer.EnsureSuccessStatusCode()
            End Using
            Dim inbox = Await Open(Function() New UberEatsViewModel())

            inbox.MainButtonCommand.Execute("refresh")
            Await Until(Function() inbox.Orders IsNot Nothing AndAlso inbox.Orders.Any(Function(x) x.CustomerName = "Uma E."))
            Dim offered = inbox.Orders.Single(Function(x) x.CustomerName = "Uma E.")
            Assert.True(offered.AcceptOrderButtonVisible)

            inbox.ShowAcceptOrderConfirmationCommand.Execute(offered.id)
            inbox.MainButtonCommand.Execute("acceptorderconfirm")
            Await Until(Function() CInt(Scalar("Select Count(*) From Tickets Where Notes = @p0", "UBER EATS " & offered.display_id)) = 1)
            Assert.Equal(24.0, CDbl(Scalar("Select Subtotal From Tickets Where Notes = @p0", "UBER EATS " & offered.display_id)), 2)
            Assert.Equal("Uma E.", CStr(Scalar("Select CustomerName From Tickets Where Notes = @p0", "UBER EATS " & offered.display_id)))
            Await Until(Function() inbox.Orders.Any(Function(x) x.id = offered.id AndAlso x.state = "ACCEPTED"))
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_UBEREATS_URL", Nothing)
            orderService.StopAsync().Wait()
        End Try
    End Function

End Class
