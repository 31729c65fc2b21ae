Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

' The desktop tests point the one store of Ioc.Default at a data service and log a user in;
' no other test may read that store meanwhile.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The desktop view models' tests share one data service over a fresh store database.
''' </summary>
<CollectionDefinition("Desktop")>
Public Class DesktopCollection
    Implements ICollectionFixture(Of RunningDataService)
End Class

''' <summary>
''' The store of Ioc.Default (LoginPadTests sets it up) pointed at the running data service with
''' the seeded manager logged in and the start's lists loaded; what the other tests set is back
''' when the test ends.
''' </summary>
Public MustInherit Class DesktopStore
    Implements IDisposable

    Protected ReadOnly Service As RunningDataService
    Protected ReadOnly Store As IRepository
    Private ReadOnly _userBefore As User
    Private ReadOnly _taxesBefore As List(Of Tax)
    Private ReadOnly _orderTypesBefore As List(Of OrderType)
    Private ReadOnly _themeBefore As AppTheme
    Private ReadOnly _usersBefore As List(Of User)

    Protected Sub New(service As RunningDataService)
        Me.Service = service
        Call New LoginPadTests().Digits_MakeAStarredPinOfAtMostSeven().Wait()
        Store = Ioc.Default.GetRequiredService(Of IRepository)
        Store.HttpClient.BaseAddress = service.BaseAddress
        _userBefore = Store.CurrentUser
        _taxesBefore = Store.Taxes
        _orderTypesBefore = Store.OrderTypes
        _themeBefore = Store.AppTheme
        _usersBefore = Store.Users
        ' The lists the start loads from the service (taxes, payment types, report header ...).
        Store.InitialSetup(True).Wait()
        Store.Users = Service.Client.GetUsers().Result.ToList()
        Store.DeliveryMapSettings = Service.Client.GetDeliveryMapSettings().Result
        Store.OrderTypes = Service.Client.OrderTypes().Result.ToList()
        Store.AppTheme = Service.Client.GetAppTheme().Result
        Store.CurrentUser = New User With {.UserId = 1, .CurrentPermission = New Permission With {.AllowViewManagerScreenTotals = True}}
    End Sub

    ''' <summary>
    ''' A screen as the start makes it: created, then told that the store is loaded, so it reads
    ''' the location settings (waits for the number pads' limit).
    ''' </summary>
    Protected Shared Async Function Open(Of T As ViewModels.Base.BaseViewModel)(create As Func(Of T)) As Task(Of T)
        Dim screen = create()
        WeakReferenceMessenger.Default.Send(New BaseViewModelSetupMessage())
        Await Until(Function() screen.NumberPadInputLimit > 0)
        Return screen
    End Function

    ''' <summary>Waits (at most 20 s) for what a command started without waiting to show.</summary>
    Protected Shared Async Function Until(condition As Func(Of Boolean)) As Task
        For i = 1 To 200
            If condition() Then Return
            Await Task.Delay(100)
        Next
        Assert.True(condition(), "not reached in 20 s")
    End Function

    ''' <summary>The cash that drawer 1 of this station should hold, as the service counts it.</summary>
    Protected Async Function CashInDrawerOne() As Task(Of Double)
        Dim drawer = Await Service.Client.CashDrawerResetSummary(1, False, "", "", "", "", "", Store.MiniReportHeaderText,
            PosExtensions.Utilities.MiscUtilities.GetPosStationId(), 0, False, False, False)
        Return drawer.CashInDrawer
    End Function

    ''' <summary>A port on 127.0.0.1 that nothing listens on now, for a stand-in that a test starts.</summary>
    Friend Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>The first value that the query finds in the store database (its values as parameters).</summary>
    Protected Shared Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using connection As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            connection.Open()
            Using command As New System.Data.SqlClient.SqlCommand(sql, connection)
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>The text of the one document that the printer stand-in printed under this name (waits 10 s).</summary>
    Protected Async Function Printed(documentName As String) As Task(Of String)
        Dim folder = IO.Path.Combine(Service.Folder, "Printers")
        Dim pattern = "*_" & documentName.Replace(" ", "-") & "_*"
        Await Until(Function() IO.Directory.Exists(folder) AndAlso IO.Directory.GetFiles(folder, pattern).Length > 0)
        Return IO.File.ReadAllText(IO.Directory.GetFiles(folder, pattern).Single())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Store.CurrentUser = _userBefore
        Store.Taxes = _taxesBefore
        Store.OrderTypes = _orderTypesBefore
        Store.AppTheme = _themeBefore
        Store.Users = _usersBefore
    End Sub

End Class
