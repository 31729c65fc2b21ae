' Checks that a status set through the table status picker is stored for the table and read back.
' The test saves an order on seating chart 2 and calls SetTable before the status command. It
' waits for the service to report the status, then calls SetTable again so the picker reloads it.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The desktop table status picker: a status chosen for an order's table is recorded and read back.
''' </summary>
<Collection("Desktop")>
Public Class TableStatusViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function ChosenStatus_IsTheTablesStatusAfterwards() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 2, .Guests = 2, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        Dim picker = New TableStatusViewModel()
        ' SetTable must run before SetTableStatusCommand so the command acts on this order's
        ' table.
        Await picker.SetTable(orderId, 2)

        picker.SetTableStatusCommand.Execute(6)

        ' The predicate blocks on .Result of the service call each time it is polled.
        Await Until(Function() Service.Client.GetTableStatus(2).Result = 6)
        Await picker.SetTable(orderId, 2)
        Assert.Equal(6, picker.SelectedTableStatusId)
    End Function

End Class
