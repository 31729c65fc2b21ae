' Saves one order for user 1 through the running data service and counts that user's open orders
' straight from the Tickets table. It then creates the action bar, sets the store's current user
' and broadcasts a refresh message. Finally it waits for the bar's status text, which must begin
' with the same open count.
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The desktop action bar: its refresh shows the user's own open and settled orders from the service.
''' </summary>
<Collection("Desktop")>
Public Class UserActionButtonsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Refresh_CountsTheUsersOpenAndSettledOrders() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
        ' Counts rows of user 1 that are neither settled nor voided, with null flags read as 0.
        ' Orders left by earlier tests in the shared database are counted too, so the check uses
        ' this number rather than a fixed 1.
        Dim open = CInt(Scalar("Select Count(*) From Tickets Where UserId = 1 And IsNull(Settled, 0) = 0 And IsNull(Void, 0) = 0"))
        Dim bar = New UserActionButtonsViewModel()
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermissionId = 1, .FirstName = "Sam"}

        WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())

        ' The refresh finishes after Send returns, so the test polls until the status property is
        ' filled.
        Await Until(Function() bar.CurrentUserStatus IsNot Nothing)
        ' The trailing space keeps a count of 1 from matching a status that starts with 12.
        Assert.StartsWith(open & " ", bar.CurrentUserStatus)
        Assert.True(bar.ManagerButtonEnabled)
        Assert.True(open >= 1)
    End Function

End Class
