Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports Newtonsoft.Json.Linq

''' <summary>
''' A room charge through the Cloudbeds screen against the hotel system's stand-in
''' (stubs/Cloudbeds), which the store's settings point the screen at: the order is posted to the
''' checked-in guest's folio, logged as a room charge and settled.
''' </summary>
<Collection("Desktop")>
Public Class CloudbedsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Order_IsPostedToTheGuestsRoomAndSettled() As Task
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim token = Guid.NewGuid().ToString("N")
        Dim hotel = Global.Cloudbeds.CloudbedsService.Build({"--Cloudbeds:Port=" & port, "--Cloudbeds:ApiToken=" & token})
        Await hotel.StartAsync()
        Try
            Dim address = "http://127.0.0.1:" & port & "/"
            Scalar("Update LocationSettingsStrings Set SettingValue = @p0 Where SettingKey = @p1", token, "CloudbedsApiToken")
            Scalar("Update LocationSettingsStrings Set SettingValue = @p0 Where SettingKey = @p1", address, "CloudbedsApiUrl")
            Dim reservationId As String
            Using http As New HttpClient()
                ' The front desk checks the guest into room 204.
                Dim answer = Await http.PostAsync(address & "reservations", New StringContent("{""firstName"":""Rhea"",""lastName"":""Stay"",""room"":""204""}", Text.Encoding.UTF8, "application/json"))
                reservationId = CStr(JObject.Parse(Await answer.Content.ReadAsStringAsync())("reservationID"))
            End Using
            Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 20, .Tax1 = 0, .CustomerName = "", .Notes = ""}
            Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 20, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
            Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})

            Dim roomCharge = Await Open(Function() New CloudbedsViewModel())
            Await roomCharge.InitialSetup()
            Await roomCharge.StartOver(orderId, 20, 1)
            Assert.Contains(roomCharge.Reservations, Function(x) x.ReservationId = reservationId AndAlso x.Room = "204")

            roomCharge.ReservationSelectedCommand.Execute(reservationId)
            roomCharge.MainButtonCommand.Execute("PROCESSROOMCHARGE")
            Await Until(Function() CInt(Scalar("Select Count(*) From RoomCharges Where TicketId = @p0", orderId)) = 1)
            Assert.Equal("POSTED TO ROOM 204", roomCharge.TransactionResultHeaderText)
            Await Until(Function() CBool(Scalar("Select Settled From Tickets Where TicketId = @p0", orderId)))
            Using http As New HttpClient()
                Dim folio = JObject.Parse(Await http.GetStringAsync(address & "folio?reservationID=" & reservationId))
                Assert.Equal(20.0, CDbl(folio("balance")), 2)
            End Using

            roomCharge.MainButtonCommand.Execute("SIGNATURESLIP")
            Assert.Contains("204", Await Printed("report"))
        Finally
            hotel.StopAsync().Wait()
        End Try
    End Function

End Class
