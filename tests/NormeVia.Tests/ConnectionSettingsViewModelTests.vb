' The test points the preferences file at the service's folder through an environment variable,
' listens for the page-pop message, then edits and saves. A second view model reads the values
' back. Finally restores the variable and drops the listener, so later tests see neither.
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.ConnectionSettings

''' <summary>
''' The desktop connection settings: the data service's address and port, edited and saved on the
''' device, come back trimmed when the screen next opens; saving closes the page.
''' </summary>
<Collection("Desktop")>
Public Class ConnectionSettingsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Sub SavedAddressAndPort_AreShownTrimmedNextTime()
        Dim preferencesBefore = Environment.GetEnvironmentVariable("WELSANEX_PREFERENCES")
        ' A file in the test service's folder keeps the save off the device's real preferences.
        Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", IO.Path.Combine(Service.Folder, "connection-preferences.json"))
        Dim popped = False
        WeakReferenceMessenger.Default.Register(Of XamarinPopAsyncMessage)(Me, Sub(r, m) popped = True)
        Try
            Dim settings As New ConnectionSettingsViewModel()
            settings.ShowEditorCommand.Execute(Nothing)
            settings.HostNameIp = " 127.0.0.1 "
            settings.PortNumber = "7765 "

            settings.SaveSettingsCommand.Execute(Nothing)

            Assert.True(popped)
            Assert.False(settings.EditorVisible)
            Dim reopened As New ConnectionSettingsViewModel()
            Assert.Equal("127.0.0.1", reopened.HostNameIp)
            Assert.Equal("7765", reopened.PortNumber)
        Finally
            WeakReferenceMessenger.Default.Unregister(Of XamarinPopAsyncMessage)(Me)
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", preferencesBefore)
        End Try
    End Sub

End Class
