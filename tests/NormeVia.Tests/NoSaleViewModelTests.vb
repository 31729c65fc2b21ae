' Presses the Customer Change reason on the no-sale screen and checks that user 1's no sale is
' written to both the employee actions log and the no-sale log.
Imports DataService.Tests
Imports NormeVia

''' <summary>
''' A no sale through the no-sale screen's reason buttons: the log entry and the user's action.
''' </summary>
<Collection("Desktop")>
Public Class NoSaleViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function NoSale_LogsTheReasonAndTheUsersAction() As Task
        Dim noSale = Await Open(Function() New NoSaleViewModel())
        Dim reason = noSale.NoSaleReasons.Single(Function(x) x.NoSaleReason1 = "Customer Change")

        noSale.NoSaleButtonClickedCommand.Execute(reason.NoSaleReasonId)

        ' The action log is polled because the command's work is not awaited, and the no-sale log
        ' is checked only after it.
        Await Until(Function() CInt(Scalar("Select Count(*) From EmployeeActionsLog Where UserId = 1 And ActionId = @p0", CInt(LormeTia.Enums.eUserAction.NoSale))) = 1)
        Assert.Equal(1, CInt(Scalar("Select Count(*) From NoSaleLog Where UserId = 1 And NoSaleReasonId = @p0", reason.NoSaleReasonId)))
    End Function

End Class
