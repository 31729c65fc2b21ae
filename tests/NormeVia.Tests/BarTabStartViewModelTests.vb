' The test saves an empty order through the service, starts the tab on it, types on the tab's keys
' as its view would, saves, and then reads the BarTabs row from the database.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' Starting a bar tab on the desktop: a typed name and limit make the order's tab.
''' </summary>
<Collection("Desktop")>
Public Class BarTabStartViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function TypedNameAndLimit_StartTheOrdersTab() As Task
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 0, .Tax1 = 0, .CustomerName = "", .Notes = ""}
        Dim orderId = Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail), .UserId = 1})
        Dim tab = New BarTabStartViewModel()
        tab.StartNew(orderId, False, 0)
        ' The "space" key adds a blank, so these five keys spell "JOE B".
        For Each key In {"J", "O", "E", "space", "B"}
            tab.ButtonClickCommand.Execute(key)
        Next
        tab.EditModeCommand.Execute(Nothing)
        ' After EditModeCommand the digits go to the amount: 7 then 5 make 75.
        For Each key In {"7", "5"}
            tab.ButtonClickCommand.Execute(key)
        Next
        tab.MainButtonCommand.Execute("save")

        ' The save reaches the database later, so the test waits until the order has exactly one
        ' tab row.
        Await Until(Function() CInt(Scalar("Select Count(*) From BarTabs Where TicketId = @p0", orderId)) = 1)
        Assert.Equal("JOE B", CStr(Scalar("Select CustomerName From BarTabs Where TicketId = @p0", orderId)))
        Assert.Equal(75.0, CDbl(Scalar("Select Amount From BarTabs Where TicketId = @p0", orderId)))
    End Function

End Class
