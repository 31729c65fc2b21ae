Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' Delivery dispatch through its screen: a delivery order is sent out with a driver and checked
''' back in with its cash.
''' </summary>
<Collection("Desktop")>
Public Class DeliveriesViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function DeliveryOrder_GoesOutWithTheDriverAndComesBackPaid() As Task
        Dim customer = Await Service.Client.SaveCustomer(New Customer With {.FirstName = "Dee", .LastName = "Livery", .PhoneNumber = "5550142"})
        Scalar("Insert Into CustomerDetails (CustomerId, StreetNumber, Street, City) Values (@p0, @p1, @p2, @p3)", customer.CustomerId, "12", "Harbour Road", "Port Town")
        Dim address = CInt(Scalar("Select Max(CustomerDetailsId) From CustomerDetails Where CustomerId = @p0", customer.CustomerId))
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 3, .Guests = 1, .Subtotal = 12, .Tax1 = 0, .CustomerName = "", .Notes = "", .CustomerDetailsId = address}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 12, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        Dim deliveries = Await Open(Function() New DeliveriesViewModel())

        deliveries.MainButtonCommand.Execute("SENDOUT")
        Await Until(Function() deliveries.CheckOutVisible)
        Dim unsent = deliveries.OpenDeliveries.Single(Function(x) x.OrderId = orderId)
        Assert.Equal("Dee Livery", unsent.Customer.FullNameText)
        Assert.Equal(12, unsent.BalanceDue, 2)
        Assert.Equal("12 Harbour Road", unsent.Customer.StreetNumberAndAddress)
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.SelectedDriverID = 2)
        deliveries.OpenDeliveryButtonCommand.Execute(orderId)
        Assert.True(deliveries.SubmitButtonEnabled)
        deliveries.MainButtonCommand.Execute("CONTINUENEWDELIVERY")
        Await Until(Function() deliveries.CheckInOutVisible AndAlso Not deliveries.OpenDeliveries.Any(Function(x) x.OrderId = orderId))
        Assert.Equal(1, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))

        deliveries.MainButtonCommand.Execute("CHECKIN")
        Await Until(Function() deliveries.CheckInVisible)
        deliveries.DriverSelectedCommand.Execute(2)
        Await Until(Function() deliveries.DriverActiveDeliveries.Any(Function(x) x.OrderId = orderId))
        ' The driver hands in the cash for it.
        deliveries.CheckInSettleCashCommand.Execute(orderId)
        Await Until(Function() Not deliveries.DriverActiveDeliveries.Any(Function(x) x.OrderId = orderId))
        Assert.Equal(2, CInt(Scalar("Select DeliveryStatus From Tickets Where TicketId = @p0", orderId)))
        Assert.NotNull(Scalar("Select TimeIn From Deliveries Where TicketId = @p0 And UserId = 2", orderId))
        Assert.True(CBool(Scalar("Select Settled From Tickets Where TicketId = @p0", orderId)))
        Assert.Equal(12.0, CDbl(Scalar("Select Sum(Amount) From Transactions Where TicketId = @p0 And TransactionTypeId = 1", orderId)), 2)
    End Function

End Class
