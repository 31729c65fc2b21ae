Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The desktop settle screen: an order paid in cash is settled with its transaction and change.
''' </summary>
<Collection("Desktop")>
Public Class SettleScreenViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function CashWholeAmount_SettlesTheOrderAndGivesTheChange() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        Store.AppTheme = Await Service.Client.GetAppTheme()
        Store.OrderTypes = (Await Service.Client.OrderTypes()).ToList()
        Dim settle = Await Open(Function() ServiceReferences.SettleScreenRef())
        Await settle.LoadOrder(orderId, 1, 2, False, 0, False, False)
        Dim due = settle.CurrentOrder.BalanceDue

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.Cash))
        settle.AmountTenderedNumberPadButtonCommand.Execute(108)

        Await Until(Function() CBool(Scalar("Select IsNull(Settled, 0) From Tickets Where TicketId = @p0", orderId)))
        Assert.Equal(CDbl(Int(due) + 1), CDbl(Scalar("Select Sum(AmountTendered) From Transactions Where TicketId = @p0 And TransactionTypeId = 1", orderId)), 2)
        Assert.Equal(CDbl(due), CDbl(Scalar("Select Sum(Amount) From Transactions Where TicketId = @p0", orderId)), 2)
    End Function

End Class
