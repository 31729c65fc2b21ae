Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The customer display mirrors order entry's guest check: a recalled order shows its order type
''' and number and its lines; the display's own colour is the station's registry value.
''' </summary>
<Collection("Desktop")>
Public Class LCDDisplayViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Display_MirrorsTheRecalledGuestCheck() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 6, .Guests = 1, .Subtotal = 7.49, .Tax1 = 0, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Nachos", .PriceEach = 7.49, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 2, .GuestId = 1}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        Dim display = Await Open(Function() New LCDDisplayViewModel())
        ' The manager logged in, with the job's permissions.
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = (Await Service.Client.Permissions()).Single(Function(p) p.PermissionId = 1)}
        Dim entry = ServiceReferences.OrderEntryRef()
        Await entry.InitialSetup()

        Await entry.StartOrder(0, orderId, 0, 0, 0, 0, False, False, 0, "0")

        Assert.Equal("Dine In " & entry.TT_ORDER & " " & orderId, entry.CurrentOrderInfo.OrderTypeTextLCDDisplay)
        Assert.Contains(entry.GuestCheckList.SelectMany(Function(x) x.OrderItems), Function(x) x.ItemName = "Nachos")
        ' The registry reads empty here by design, so the display keeps its view's own colour.
        Assert.Equal("", display.GuestCheckBackground)
    End Function

End Class
