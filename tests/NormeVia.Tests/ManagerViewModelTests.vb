Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The manager screen's jobs, driven through its commands as its view binds them, against the
''' data service and its database.
''' </summary>
<Collection("Desktop")>
Public Class ManagerViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>Cash drawers, then drawer 1 (the seed assigns drawers): its summary.</summary>
    Private Shared Async Function DrawerOne(manager As ManagerViewModel) As Task(Of CashDrawerResetInfo)
        manager.MainButtonClickedCommand.Execute("CASHDRAWERS")
        Await Until(Function() manager.DrawerResetSelectDrawerVisible)
        manager.MainButtonClickedCommand.Execute("DRAWERONERESET")
        Await Until(Function() manager.CashDrawersVisible AndAlso Not manager.DrawerResetSelectDrawerVisible)
        Return manager.ActiveCashDrawerInfo
    End Function

    <Fact>
    Public Async Function CashDrop_IsRecordedAndTakenFromTheDrawerCount() As Task
        Dim manager = Await Open(Function() New ManagerViewModel())
        Dim before = (Await DrawerOne(manager)).CashInDrawer

        manager.MainButtonClickedCommand.Execute("CASHDROPS")
        Await Until(Function() manager.CashDropsVisible)
        For Each key In {"2", "5", "0", "0", "100"}
            manager.CashDropNumberPadButtonCommand.Execute(key)
        Next
        Await Until(Function() manager.CashDropsList.Any(Function(x) x.Amount = 25))

        Assert.Equal(before - 25, (Await DrawerOne(manager)).CashInDrawer, 2)
    End Function

    <Fact>
    Public Async Function DrawerCountAndReset_LogsTheCountAndEmptiesTheDrawer() As Task
        Dim manager = Await Open(Function() New ManagerViewModel())
        Await Service.Client.AddCashDrop(New CashDropInfo With {.UserId = 1, .CashDrawerId = 1, .Amount = 10, .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId()})
        Dim drawer = Await DrawerOne(manager)
        Assert.NotEqual(0, drawer.CashInDrawer - drawer.StartAmount)

        manager.MainButtonClickedCommand.Execute("RESETDRAWER")
        Await Until(Function() manager.CashDrawerCountVisible)
        For Each key In {7, 5, 0, 0, 100}
            manager.DrawerCountNumberPadButtonCommand.Execute(key)
        Next
        Assert.Equal(75, manager.ActiveCashDrawerInfo.DrawerCount, 2)
        manager.MainButtonClickedCommand.Execute("RESETDRAWERSAVECOUNT")
        Await Until(Function() manager.CashDrawersVisible AndAlso manager.DrawerResetSelectDrawerVisible)

        Assert.Equal(manager.CashDrawer1Info.StartAmount, manager.CashDrawer1Info.CashInDrawer, 2)
        Dim logs = Await Service.Client.GetDrawerResetLogs(0)
        Assert.Contains(logs, Function(x) x.TextReport.Contains("DRAWER RESET ID"))
    End Function

End Class
