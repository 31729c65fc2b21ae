' Checks that confirming the submit dialog closes it and makes order entry save its order. The
' test first sets a manager as the current user and starts an order in order entry with one menu
' item. It then opens the confirmation through the Ioc container for the order-entry caller. The
' dialog closes at once, and the save is found by waiting for the Tickets count to grow by one.
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports NormeVia.ViewModels

''' <summary>
''' The submit confirmation: confirmed, it hands the submit to order entry, which saves the order;
''' the dialog closes.
''' </summary>
<Collection("Desktop")>
Public Class SubmitConfirmationViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function ConfirmedSubmit_SavesTheOrderInOrderEntry() As Task
        ' The manager logged in, with the job's permissions.
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = (Await Service.Client.Permissions()).Single(Function(p) p.PermissionId = 1)}
        ' The confirmation hands the submit to this same OrderEntryRef instance, which must
        ' already hold the started order.
        Dim entry = ServiceReferences.OrderEntryRef()
        Await entry.InitialSetup()
        ' The seating chart passed here, 6, is the value checked on the saved ticket.
        Await entry.StartOrder(1, 0, 0, 0, 6, 1, False, False, 0, "0")
        ' The detail checked at the end is named Chicken Sandwich.
        Await entry.AddRegularMenuItemAsync(4)
        Dim confirmation = Ioc.Default.GetRequiredService(Of SubmitConfirmationViewModel)()
        confirmation.StartOver(SubmitConfirmationCaller.OrderEntrySubmit)
        Assert.Equal(confirmation.TT_SUBMIT & " " & confirmation.TT_CONFIRM, confirmation.Header)
        ServiceReferences.MainWindowRef().SubmitConfirmationVisible = True
        ' The count taken before the submit makes the new ticket detectable as one more.
        ' Max(TicketId) then treats the newest ticket as the highest id.
        Dim before = CInt(Scalar("Select Count(*) From Tickets"))

        confirmation.MainButtonCommand.Execute("submit")

        ' The dialog is already hidden when the command returns, before the order shows up in the
        ' database.
        Assert.False(ServiceReferences.MainWindowRef().SubmitConfirmationVisible)
        Await Until(Function() CInt(Scalar("Select Count(*) From Tickets")) = before + 1)
        Dim orderId = CInt(Scalar("Select Max(TicketId) From Tickets"))
        Assert.Equal(6, CInt(Scalar("Select SeatingChartId From Tickets Where TicketId = @p0", orderId)))
        Await Until(Function() CInt(Scalar("Select Count(*) From TicketDetails Where TicketId = @p0 And ItemName = @p1", orderId, "Chicken Sandwich")) = 1)
    End Function

End Class
