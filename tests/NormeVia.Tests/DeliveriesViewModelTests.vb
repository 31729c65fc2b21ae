' Drives the delivery screen through the commands its buttons bind and checks both the screen's
' lists and the rows the data service writes to the store database. DeliveryOrder creates each
' order through the service client and Open makes the screen. Each command is followed by Until,
' because the commands start their work without waiting for it. CheckInPanel is the shared way
' into a driver's active deliveries. Rows and settings that a test adds directly are removed or
' reset in Finally blocks, so later tests in the shared collection start from the same store.
Imports System.Net.Http
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' Delivery dispatch through its screen: a delivery order is sent out with a driver and checked
''' back in with its cash; a check-in is undone; a delivery is cancelled; a driver's phone is
''' registered through the delivery app's service (its stand-in, stubs/DeliveryApp), located, its
''' trail listed with Google's addresses (stubs/TwilioGoogle), and removed; a call center's order
''' going out is reported to it.
''' </summary>
<Collection("Desktop")>
Public Class DeliveriesViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>A delivery order (order type 3) of one line at this price.</summary>
    Private Async Function DeliveryOrder(price As Double, Optional discount As Double = 0, Optional address As Integer = 0, Optional callCenterTicketId As Integer = 0) As Task(Of Integer)
        ' Tax1 is 0 and Subtotal is the price, so the balance due is the price less the discount.
        ' For example, 12 with a discount of 2 leaves the 10 that the first test expects.
        ' CustomerDetailsId 0 and CallCenterTicketId 0 are the defaults when a test passes no
        ' address or call center ticket.
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 3, .Guests = 1, .Subtotal = price, .Tax1 = 0, .Discount = discount, .CustomerName = "", .Notes = "",
            .CustomerDetailsId = address, .CallCenterTicketId = callCenterTicketId}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = price, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        ' The integer that SaveOrder returns is used by every test as the order's id, both in the
        ' screen's lists and in the Tickets queries.
        Return Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
    End Function

    ''' <summary>The check-in panel with the seeded server (user 2) as the driver, once this order shows in it.</summary>
    Private Shared Async Function CheckInPanel(deliveries As DeliveriesViewModel, orderId As Integer) As Task
        ' The CHECKIN panel is opened first and waited for before the driver is picked; the
        ' driver's list is then awaited until this order shows, so callers can act on it at once.
        deliveries.MainButtonCommand.Execute("CHECKIN")
        Await Until(Function() deliveries.CheckInVisible)
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.DriverActiveDeliveries.Any(Function(x) x.OrderId = orderId))
    End Function

    <Fact>
    Public Async Function DeliveryOrder_GoesOutWithTheDriverAndComesBackPaid() As Task
        ' The customer is saved through the service. Its address row is inserted straight into the
        ' database, and its id is read back as the highest one for that customer; with parallel
        ' tests disabled, that is the row just inserted.
        Dim customer = Await Service.Client.SaveCustomer(New Customer With {.FirstName = "Dee", .LastName = "Livery", .PhoneNumber = "5550142"})
        Scalar("Insert Into CustomerDetails (CustomerId, StreetNumber, Street, City) Values (@p0, @p1, @p2, @p3)", customer.CustomerId, "12", "Harbour Road", "Port Town")
        Dim address = CInt(Scalar("Select Max(CustomerDetailsId) From CustomerDetails Where CustomerId = @p0", customer.CustomerId))
        ' A price of 12 with a discount of 2 gives the balance due of 10 asserted below and the 10
        ' later settled in cash.
        Dim orderId = Await DeliveryOrder(12, discount:=2, address:=address)
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())

        deliveries.MainButtonCommand.Execute("SENDOUT")
        Await Until(Function() deliveries.CheckOutVisible)
        Dim unsent = deliveries.OpenDeliveries.Single(Function(x) x.OrderId = orderId)
        Assert.Equal("Dee Livery", unsent.Customer.FullNameText)
        Assert.Equal(10, unsent.BalanceDue, 2)
        Assert.Equal("12 Harbour Road", unsent.Customer.StreetNumberAndAddress)
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.SelectedDriverID = 2)
        ' The order is put on the trip of the driver selected just before; with both chosen, the
        ' submit button is enabled.
        deliveries.OpenDeliveryButtonCommand.Execute(orderId)
        Assert.True(deliveries.SubmitButtonEnabled)
        deliveries.MainButtonCommand.Execute("CONTINUENEWDELIVERY")
        ' Both conditions are awaited: the panel returns to the check-in/out choice, and the order
        ' has left the unsent list.
        Await Until(Function() deliveries.CheckInOutVisible AndAlso Not deliveries.OpenDeliveries.Any(Function(x) x.OrderId = orderId))
        ' Sending out leaves the ticket at delivery status 1. The check-in below moves it to 2,
        ' and cancelling puts it back to 0.
        Assert.Equal(1, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))

        ' The driver, clocked in on drawer 2, hands in the cash for it.
        Scalar("Insert Into TimeSheet (UserId, ShiftStart, CashDrawerId) Values (2, @p0, 2)", Now)
        ' Finally removes the open time sheet row even when a wait fails, so user 2 is not left
        ' clocked in on drawer 2 for later tests.
        Try
            Await CheckInPanel(deliveries, orderId)
            ' Settling the order in cash takes it off the driver's active list, which is awaited
            ' on the next line.
            deliveries.CheckInSettleCashCommand.Execute(orderId)
            Await Until(Function() Not deliveries.DriverActiveDeliveries.Any(Function(x) x.OrderId = orderId))
        Finally
            Scalar("Delete From TimeSheet Where UserId = 2 And CashDrawerId = 2 And ShiftEnd Is Null")
        End Try
        Assert.Equal(2, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))
        Assert.NotNull(Scalar("Select TimeIn From Deliveries Where TicketId = @p0 And UserId = 2", orderId))
        Assert.True(CBool(Scalar("Select Settled From Tickets Where TicketId = @p0", orderId)))
        ' The cash sale of 10 is booked on drawer 2, the one the driver's time sheet row names,
        ' and not on the station's own drawer.
        Assert.Equal(10.0, CDbl(Scalar("Select Sum(Amount) From Transactions Where TicketId = @p0 And TransactionTypeId = 1 And CashDrawerId = 2", orderId)), 2)
    End Function

    <Fact>
    Public Async Function DeliveryNotSaved_IsToldAndLeftOffTheTripTicket() As Task
        Dim sentId = Await DeliveryOrder(11)
        Dim lostId = Await DeliveryOrder(13)
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())
        deliveries.MainButtonCommand.Execute("SENDOUT")
        Await Until(Function() deliveries.OpenDeliveries.Any(Function(x) x.OrderId = lostId))
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.SelectedDriverID = 2)
        ' Both orders are put on the same trip before the second is deleted, so only the second
        ' order's save can fail.
        deliveries.OpenDeliveryButtonCommand.Execute(sentId)
        deliveries.OpenDeliveryButtonCommand.Execute(lostId)
        ' The second order is gone from the store by the time it is sent, so its save fails.
        Scalar("Delete From Tickets Where TicketId = @p0", lostId)
        Dim notice As NotificationMessageInfo = Nothing
        ' The receiver is held in a local variable so the weak messenger keeps the registration
        ' alive for the test; it is unregistered in Finally so no later test receives the notices.
        Dim receiver As New Object
        WeakReferenceMessenger.Default.Register(Of NotificationMessageInfo)(receiver, Sub(r, m) notice = m)
        Try
            deliveries.MainButtonCommand.Execute("CONTINUENEWDELIVERY")
            Await Until(Function() deliveries.CheckInOutVisible AndAlso notice IsNot Nothing)
        Finally
            WeakReferenceMessenger.Default.UnregisterAll(receiver)
        End Try
        ' The notice names the failed order as "#" and its id.
        Assert.Contains("#" & lostId, notice.Message)
        Assert.Equal(1, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", sentId)))
        ' Each trip ticket entry is matched as "#", the id and "|", so that an id such as 12
        ' cannot match inside 123. The saved order is listed, and the failed one is not.
        Assert.Contains("#" & sentId & "|", deliveries.GoogleMapsTripTicketText)
        Assert.DoesNotContain("#" & lostId & "|", deliveries.GoogleMapsTripTicketText)
    End Function

    <Fact>
    Public Async Function CheckIn_IsUndone() As Task
        Dim orderId = Await DeliveryOrder(9)
        ' The order is assigned to driver 2 and checked in through the service client rather than
        ' the screen, so the test starts from an order that is already checked in.
        Await Service.Client.SaveNewDelivery(orderId, 2, False)
        Await Service.Client.CheckInDelivery(orderId)
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())

        ' The driver's checked-in orders, then the check-in undone: the order is out again.
        deliveries.MainButtonCommand.Execute("OPENCLOSEDBUTTON")
        Await CheckInPanel(deliveries, orderId)
        deliveries.UndoCheckInCommand.Execute(orderId)
        Await Until(Function() Not deliveries.DriverActiveDeliveries.Any(Function(x) x.OrderId = orderId))
        ' After the undo the order is out again, at status 1, and its delivery row's TimeIn is
        ' back to database null, read as DBNull.Value.
        Assert.Equal(1, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))
        Assert.Equal(DBNull.Value, Scalar("Select TimeIn From Deliveries Where TicketId = @p0", orderId))
    End Function

    <Fact>
    Public Async Function Cancel_PutsTheOrderBackAmongTheUnsent() As Task
        Dim orderId = Await DeliveryOrder(8)
        ' Here the order is sent out but not checked in, so it is among the driver's active
        ' deliveries when the panel opens.
        Await Service.Client.SaveNewDelivery(orderId, 2, False)
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())
        Await CheckInPanel(deliveries, orderId)

        deliveries.CheckInCancelCommand.Execute(orderId)
        Await Until(Function() deliveries.OpenDeliveries.Any(Function(x) x.OrderId = orderId))
        ' Cancelling deletes the delivery row and resets the ticket's status to 0, which is why it
        ' returns to the unsent list awaited above.
        Assert.Equal(0, CInt(Scalar("Select Count(*) From Deliveries Where TicketId = @p0", orderId)))
        Assert.Equal(0, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))
    End Function

    <Fact>
    Public Async Function DeviceRegistrations_AreListedAndRemoved() As Task
        ' The delivery app's service and Google, their stand-ins on free ports, with the delivery app on.
        Dim ports = {FreePort(), FreePort()}
        ' Each service is built with its port passed as a command-line style setting, using the
        ' ports just probed.
        Dim deliveryApp = Global.DeliveryApp.DeliveryAppService.Build({"--DeliveryApp:Port=" & ports(0)})
        Dim google = Global.TwilioGoogle.TwilioGoogleService.Build({"--TwilioGoogle:Port=" & ports(1)})
        Await deliveryApp.StartAsync()
        Await google.StartAsync()
        ' This client plays the driver's phone, posting straight to the delivery app's service.
        Dim phone As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:" & ports(0) & "/")}
        Environment.SetEnvironmentVariable("WELSANEX_DELIVERY_URL", phone.BaseAddress.ToString())
        ' The previous value is kept so that Finally can put it back. The delivery URL, by
        ' contrast, is cleared to Nothing there.
        Dim urlBefore = Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL")
        Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", "http://127.0.0.1:" & ports(1))
        ' The setting is switched on directly in the database before the screen is opened, and is
        ' switched off again in Finally.
        Scalar("Update LocationSettingsBoolean Set SettingValue = 1 Where SettingKey = @p0", "DeliveryAppEnabled")
        Dim notice As NotificationMessageInfo = Nothing
        Dim receiver As New Object
        WeakReferenceMessenger.Default.Register(Of NotificationMessageInfo)(receiver, Sub(r, m) notice = m)
        Try
            ' The driver's phone shows its code and sends two positions along Main St (100, then 200).
            Await phone.PostAsync("devices/482913", Nothing)
            ' The two positions differ only in longitude, and they are posted in this order, so
            ' the second is the newest.
            For Each position In {"{""Latitude"":43.65,""Longitude"":-79.37}", "{""Latitude"":43.65,""Longitude"":-79.36}"}
                Await phone.PostAsync("devices/482913/gps", New StringContent(position))
            Next
            Dim deliveries = Await Open(Function() New DeliveriesViewModel())
            Await deliveries.InitialSetup()
            deliveries.MainButtonCommand.Execute("CHECKIN")
            Await Until(Function() deliveries.CheckInVisible)
            deliveries.MainButtonCommand.Execute("MOBILEDEVICES")
            ' The wait is for the list to exist rather than to have entries, because no device is
            ' registered yet at this point.
            Await Until(Function() deliveries.DeliveryAppRegistrations IsNot Nothing)

            ' A wrong code is refused and nothing saved; the phone's code registers it to the driver.
            deliveries.MainButtonCommand.Execute("ADDNEWDEVICEREGISTRATION")
            deliveries.NewDeviceRegistrationDriverSelectedCommand.Execute(2)
            deliveries.NewDeviceVerificationCode = "123456"
            deliveries.MainButtonCommand.Execute("SUBMITNEWDEVICEREGISTRATION")
            Await Until(Function() notice IsNot Nothing)
            Assert.Equal("Invalid verification code", notice.Message)
            ' The refused code saved no row, so the count is read straight from the table.
            Assert.Equal(0, CInt(Scalar("Select Count(*) From DeliveryAppRegistrations")))
            deliveries.NewDeviceVerificationCode = "482913"
            deliveries.MainButtonCommand.Execute("SUBMITNEWDEVICEREGISTRATION")
            ' The registration panel closes only after a successful submit, so the wait also shows
            ' that the second code was accepted.
            Await Until(Function() Not deliveries.NewDeviceRegistrationVisible)
            Dim registration = deliveries.DeliveryAppRegistrations.Single()
            Assert.Equal("Sam Server", registration.DriverName)
            ' The current location is the address of the newest of the two positions.
            Assert.Equal("200 Main St", registration.CurrentLocation)

            ' Selected: its positions, newest first, each with its address.
            deliveries.DeviceSelectedCommand.Execute(482913)
            Await Until(Function() deliveries.LocationHistoryVisible)
            ' The history is compared in order, newest first, against the two positions posted
            ' above.
            Assert.Equal({"200 Main St", "100 Main St"}, deliveries.LocationHistory.Select(Function(x) x.Address))
            Assert.Equal("Sam Server", deliveries.CurrentLocationDriverName)

            ' Removal is by the registration's Id, read from the listed entry above.
            deliveries.RemoveDeviceRegistrationCommand.Execute(registration.Id)
            Await Until(Function() Not deliveries.DeliveryAppRegistrations.Any())
            Assert.Equal(0, CInt(Scalar("Select Count(*) From DeliveryAppRegistrations")))
        Finally
            WeakReferenceMessenger.Default.UnregisterAll(receiver)
            Scalar("Update LocationSettingsBoolean Set SettingValue = 0 Where SettingKey = @p0", "DeliveryAppEnabled")
            Environment.SetEnvironmentVariable("WELSANEX_DELIVERY_URL", Nothing)
            Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", urlBefore)
            ' Visual Basic does not allow Await inside Finally, so the services are stopped by
            ' blocking on Wait.
            deliveryApp.StopAsync().Wait()
            google.StopAsync().Wait()
        End Try
    End Function

    <Fact>
    Public Async Function CallCenterOrderOut_TellsTheCallCenterItsDriver() As Task
        ' The call center ticket id 5501 is the value matched in the OrderStatusUpdates query
        ' below.
        Dim orderId = Await DeliveryOrder(11, callCenterTicketId:=5501)
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())

        deliveries.MainButtonCommand.Execute("SENDOUT")
        Await Until(Function() deliveries.CheckOutVisible)
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.SelectedDriverID = 2)
        deliveries.OpenDeliveryButtonCommand.Execute(orderId)
        deliveries.MainButtonCommand.Execute("CONTINUENEWDELIVERY")
        ' Status 6, "driver sent out", with the driver's name.
        Await Until(Function() CInt(Scalar("Select Count(*) From OrderStatusUpdates Where PosOrderId = @p0 And OrderStatusId = 6 And CallCenterTicketId = 5501", orderId)) = 1)
        ' The note ends with the name of user 2, the driver picked for the order.
        Assert.EndsWith(": Sam Server", CStr(Scalar("Select Note From OrderStatusUpdates Where PosOrderId = @p0", orderId)))
    End Function

End Class
