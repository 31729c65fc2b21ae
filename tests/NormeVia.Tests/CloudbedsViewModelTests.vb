Imports System.Net.Http
Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports Newtonsoft.Json.Linq

''' <summary>
''' The Cloudbeds screen against the hotel system's stand-in (stubs/Cloudbeds), which the store's
''' settings point the screen at: the order is posted to the checked-in guest's folio, logged as a
''' room charge and settled, then voided from the folio; an adjustment is posted to a folio.
''' </summary>
<Collection("Desktop")>
Public Class CloudbedsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>The hotel on a free port with its own token, the store's settings pointing at it.</summary>
    Private Shared Function StartHotel() As (App As Microsoft.AspNetCore.Builder.WebApplication, Address As String)
        Dim port = FreePort()
        Dim token = Guid.NewGuid().ToString("N")
        Dim hotel = Global.Cloudbeds.CloudbedsService.Build({"--Cloudbeds:Port=" & port, "--Cloudbeds:ApiToken=" & token})
        hotel.StartAsync().Wait()
        Dim address = "http://127.0.0.1:" & port & "/"
        Scalar("Update LocationSettingsStrings Set SettingValue = @p0 Where SettingKey = @p1", token, "CloudbedsApiToken")
        Scalar("Update LocationSettingsStrings Set SettingValue = @p0 Where SettingKey = @p1", address, "CloudbedsApiUrl")
        Return (hotel, address)
    End Function

    ''' <summary>The front desk checks a guest into the room; gives the reservation's id.</summary>
    Private Shared Async Function CheckIn(address As String, lastName As String, room As String) As Task(Of String)
        Using http As New HttpClient()
            Dim guest = New JObject From {{"firstName", "Rhea"}, {"lastName", lastName}, {"room", room}}
            Dim answer = Await http.PostAsync(address & "reservations", New StringContent(guest.ToString(), Text.Encoding.UTF8, "application/json"))
            Return CStr(JObject.Parse(Await answer.Content.ReadAsStringAsync())("reservationID"))
        End Using
    End Function

    ''' <summary>The guest's folio as the front desk reads it.</summary>
    Private Shared Async Function Folio(address As String, reservationId As String) As Task(Of JObject)
        Using http As New HttpClient()
            Return JObject.Parse(Await http.GetStringAsync(address & "folio?reservationID=" & reservationId))
        End Using
    End Function

    <Fact>
    Public Async Function Order_IsPostedToTheGuestsRoomSettledAndVoided() As Task
        Dim hotel = StartHotel()
        Try
            Dim reservationId = Await CheckIn(hotel.Address, "Stay", "204")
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
            Assert.Equal(20.0, CDbl((Await Folio(hotel.Address, reservationId))("balance")), 2)

            roomCharge.MainButtonCommand.Execute("SIGNATURESLIP")
            Assert.Contains("204", Await Printed("report"))

            ' The void as the settle screen asks it: with the reservation and the sold item that the post stored.
            Dim sent = CStr(Scalar("Select PMSSent From RoomCharges Where TicketId = @p0", orderId))
            Dim soldProduct = CStr(Scalar("Select PMSResponse From RoomCharges Where TicketId = @p0", orderId))
            Assert.True(Await roomCharge.PostVoidItem(sent, soldProduct))
            Assert.Equal(0.0, CDbl((Await Folio(hotel.Address, reservationId))("balance")), 2)
        Finally
            hotel.App.StopAsync().Wait()
        End Try
    End Function

    <Fact>
    Public Async Function Adjustment_IsPostedToTheGuestsFolioAndLogged() As Task
        Dim hotel = StartHotel()
        Try
            Dim reservationId = Await CheckIn(hotel.Address, "Adjust", "310")
            Dim roomCharge = Await Open(Function() New CloudbedsViewModel())
            Await roomCharge.InitialSetup()

            Dim answer = Await roomCharge.PostAdjustment(New PosExtensions.Cloudbeds.postAdjustmentItemInfo With {.reservationId = reservationId, .type = "price", .amount = -4.5, .notes = "Cold soup"})

            Assert.True(answer.Success)
            Dim folioNow = Await Folio(hotel.Address, reservationId)
            Assert.Equal(-4.5, CDbl(folioNow("balance")), 2)
            Assert.Equal("Cold soup", CStr(folioNow("items")(0)("Note")))
            Assert.Equal(1, CInt(Scalar("Select Count(*) From CloudbedsTransactions Where TransactionType = @p0", "post-adjustment")))
        Finally
            hotel.App.StopAsync().Wait()
        End Try
    End Function

End Class
