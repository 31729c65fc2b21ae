' Exercises the prep printer override screen with the device preferences redirected to a file in
' the service's folder. Each test goes through OnFreshDevice, which deletes that file, points
' WELSANEX_PREFERENCES at it, opens the screen and runs the steps, then restores the variable. The
' assertions read both the screen's mappings and what was written to the preferences.
Imports DataService.Tests
Imports NormeVia

''' <summary>
''' The tablet's prep printer override, kept in the device's preferences: a prep printer's
''' destination steps through printers 1 to 10, its type switches back and forth, and the
''' override itself is switched on.
''' </summary>
<Collection("Desktop")>
Public Class PrepPrinterOverrideViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>Runs the steps on a device whose preferences start empty.</summary>
    Private Async Function OnFreshDevice(steps As Func(Of PrepPrinterOverrideViewModel, Task)) As Task
        ' Kept so the Finally block can put the variable back; otherwise later tests would read
        ' this test's preferences file.
        Dim preferencesBefore = Environment.GetEnvironmentVariable("WELSANEX_PREFERENCES")
        Dim file = IO.Path.Combine(Service.Folder, "prep-preferences.json")
        ' Deleting first makes the screen start with no stored mappings; File.Delete does not
        ' throw when the file is absent.
        IO.File.Delete(file)
        Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", file)
        Try
            ' The screen is opened only after the variable is set, so it loads from the fresh
            ' file.
            Await steps(Await Open(Function() New PrepPrinterOverrideViewModel()))
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", preferencesBefore)
        End Try
    End Function

    ''' <summary>
    ''' Single fails the test if the screen holds no mapping, or more than one, for the id.
    ''' </summary>
    Private Shared Function Prep(screen As PrepPrinterOverrideViewModel, id As Integer) As LormeTia.PrepPrinterMapping
        Return screen.PrepPrinterMapping.Single(Function(x) x.PrepPrinterId = id)
    End Function

    <Fact>
    Public Function Destination_StepsUpToPrinterTenThenBackToOne() As Task
        Return OnFreshDevice(Async Function(screen)
                                 ' On a fresh device, prep printer 3 starts out sent to printer 3.
                                 Assert.Equal(3, Prep(screen, 3).DestinationPrinterId)
                                 screen.TabletPrepPrinterChangeCommand.Execute(3)
                                 Assert.Equal(4, Prep(screen, 3).DestinationPrinterId)
                                 Assert.Equal(4, PosExtensions.Utilities.MiscUtilities.GetTabletPrepPrinterMap(3))
                                 ' Seven more steps from 4 run through 5, 6, 7, 8, 9 and 10, then
                                 ' wrap to 1.
                                 For i = 1 To 7
                                     screen.TabletPrepPrinterChangeCommand.Execute(3)
                                 Next
                                 Assert.Equal(1, Prep(screen, 3).DestinationPrinterId)
                                 Await Task.CompletedTask
                             End Function)
    End Function

    <Fact>
    Public Function Type_SwitchesOnAndBackOff() As Task
        Return OnFreshDevice(Async Function(screen)
                                 screen.TabletPrepPrinterChangeTypeCommand.Execute(5)
                                 Assert.Equal(1, Prep(screen, 5).PrepPrinterType)
                                 screen.TabletPrepPrinterChangeTypeCommand.Execute(5)
                                 Assert.Equal(0, Prep(screen, 5).PrepPrinterType)
                                 Assert.Equal("0", Xamarin.Essentials.Preferences.Get("PREPPRINTERTYPE5", ""))
                                 Await Task.CompletedTask
                             End Function)
    End Function

    <Fact>
    Public Function Override_IsSwitchedOnForThisTablet() As Task
        Return OnFreshDevice(Async Function(screen)
                                 Assert.Equal(screen.TT_NO, screen.TabletPrepPrintersAllowOverrideButtonText)
                                 ' An id of 0 switches the override itself rather than stepping a
                                 ' printer's destination.
                                 screen.TabletPrepPrinterChangeCommand.Execute(0)
                                 Assert.True(PosExtensions.Utilities.MiscUtilities.GetTabletPrepPrintersAllowOverride())
                                 Assert.Equal(screen.TT_YES, screen.TabletPrepPrintersAllowOverrideButtonText)
                                 Await Task.CompletedTask
                             End Function)
    End Function

End Class
