' Saves a web order through the running data service, runs the board's initial setup and loads
' that order. It then triggers check-in through the main button command with the argument CHECKIN.
' The Tickets row is polled for the result, since the command's work may end after Execute
' returns.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The web order status board, driven through the buttons that its view binds.
''' </summary>
<Collection("Desktop")>
Public Class WebOrderStatusViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function CheckIn_MarksTheLoadedWebOrderCheckedIn() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "Web", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        Dim board = New WebOrderStatusViewModel()
        Await board.InitialSetup()
        Await board.LoadOrder(orderId, True)
        Assert.Equal(orderId, board.CurrentOrder.OrderId)

        board.MainButtonCommand.Execute("CHECKIN")

        ' IsNull maps a missing flag to 0, which CBool reads as False, so the poll keeps waiting
        ' until CheckIn is written.
        Await Until(Function() CBool(Scalar("Select IsNull(CheckIn, 0) From Tickets Where TicketId = @p0", orderId)))
    End Function

End Class
