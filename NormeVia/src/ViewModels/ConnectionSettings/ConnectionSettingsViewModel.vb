' Lets the user view and edit the host name or IP and the port used to reach the data service.
' Values are read from Xamarin.Essentials Preferences when the view model is built, and again
' whenever a ViewModelInitialSetupMessage arrives, then exposed through change-notifying
' properties for binding. The save command writes them back under the same two preference keys.
' The show and finished commands toggle the editor's visibility, and saving also hides it, then
' asks the UI through the messenger to pop the page and show a confirmation snackbar.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports Xamarin.Essentials

Namespace ViewModels.ConnectionSettings
Public Class ConnectionSettingsViewModel
    Inherits ObservableObject

    Private _ShutDownCommand As RelayCommand
    Private _ShowEditorCommand As RelayCommand
    Private _SaveSettingsCommand As RelayCommand
    Private _FinishedCommand As RelayCommand

    ''' <summary>
    ''' Defaults to False, so the editor starts hidden until ShowEditorCommand runs.
    ''' </summary>
    Dim _EditorVisible As Boolean

    Public Property ShutDownCommand() As RelayCommand
        Get
            Return _ShutDownCommand
        End Get
        Set
            If Equals(_ShutDownCommand, Value) Then
                Return
            End If
            _ShutDownCommand = Value
            OnPropertyChanged(NameOf(ShutDownCommand))
        End Set
    End Property

    Public Property ShowEditorCommand() As RelayCommand
        Get
            Return _ShowEditorCommand
        End Get
        Set
            If Equals(_ShowEditorCommand, Value) Then
                Return
            End If
            _ShowEditorCommand = Value
            OnPropertyChanged(NameOf(ShowEditorCommand))
        End Set
    End Property

    Public Property SaveSettingsCommand() As RelayCommand
        Get
            Return _SaveSettingsCommand
        End Get
        Set
            If Equals(_SaveSettingsCommand, Value) Then
                Return
            End If
            _SaveSettingsCommand = Value
            OnPropertyChanged(NameOf(SaveSettingsCommand))
        End Set
    End Property

    Public Property FinishedCommand() As RelayCommand
        Get
            Return _FinishedCommand
        End Get
        Set
            If Equals(_FinishedCommand, Value) Then
                Return
            End If
            _FinishedCommand = Value
            OnPropertyChanged(NameOf(FinishedCommand))
        End Set
    End Property

    Public Property EditorVisible() As Boolean
        Get
            Return _EditorVisible
        End Get
        Set
            If _EditorVisible = Value Then
                Return
            End If
            _EditorVisible = Value
            OnPropertyChanged(NameOf(EditorVisible))
        End Set
    End Property

    Private _HeaderText As String

    Public Property HeaderText() As String
        Get
            Return _HeaderText
        End Get
        Set
            ' Ordinal comparison means a case-only change such as "Host" to "host" still raises
            ' PropertyChanged, while assigning identical text raises nothing.
            If String.Equals(_HeaderText, Value, StringComparison.Ordinal) Then
                Return
            End If
            _HeaderText = Value
            OnPropertyChanged(NameOf(HeaderText))
        End Set
    End Property

    Private _SubheaderText As String

    Public Property SubheaderText() As String
        Get
            Return _SubheaderText
        End Get
        Set
            If String.Equals(_SubheaderText, Value, StringComparison.Ordinal) Then
                Return
            End If
            _SubheaderText = Value
            OnPropertyChanged(NameOf(SubheaderText))
        End Set
    End Property

    Private _HostNameIp As String

    Public Property HostNameIp() As String
        Get
            Return _HostNameIp
        End Get
        Set
            If String.Equals(_HostNameIp, Value, StringComparison.Ordinal) Then
                Return
            End If
            _HostNameIp = Value
            OnPropertyChanged(NameOf(HostNameIp))
        End Set
    End Property

    ''' <summary>
    ''' The port is kept as text, so whatever the user types binds without conversion and is stored
    ''' as a string.
    ''' </summary>
    Private _PortNumber As String

    Public Property PortNumber() As String
        Get
            Return _PortNumber
        End Get
        Set
            If String.Equals(_PortNumber, Value, StringComparison.Ordinal) Then
                Return
            End If
            _PortNumber = Value
            OnPropertyChanged(NameOf(PortNumber))
        End Set
    End Property

    Sub New()
        Try

            ' The handler ignores the message's contents and just reloads the stored values and
            ' texts. This lets other code refresh this view model after preferences change. The
            ' weak-reference messenger does not by itself keep this instance alive.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, x)
                                                                                             InitialSetup()
                                                                                         End Sub)
            ShowEditorCommand = New RelayCommand(Sub()
                                                     EditorVisible = True
                                                 End Sub)
            SaveSettingsCommand = New RelayCommand(Sub()
                                                       SaveSettings()
                                                   End Sub)
            FinishedCommand = New RelayCommand(Sub()
                                                    EditorVisible = False
                                                End Sub)
            ' Loads the stored values at once, so bound fields are filled before any message
            ' arrives.
            InitialSetup()
        Catch ex As Exception
            ' Failures are logged and swallowed. If a step throws, the commands after it stay
            ' Nothing.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preferences.Get returns its second argument when the key is absent, so on a first run the
    ''' port field shows "765" and the host field shows its default text.
    ''' </summary>
    Public Sub InitialSetup()
        Try
            HostNameIp = Preferences.Get("DataServiceIp", "192.168.1.x")
            PortNumber = Preferences.Get("DataServicePort", "765")
            HeaderText = "Data Service Connection Settings"
            SubheaderText = "Run the data service application at the main pos station and open the host settings tab to view the host name and port number"

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    Private Sub SaveSettings()
        Try
            ' These keys must match the ones read in InitialSetup, or saved values would never be
            ' reloaded. Trim drops surrounding spaces, so " 765 " is stored as "765".
            Preferences.Set("DataServiceIp", Trim(HostNameIp))
            Preferences.Set("DataServicePort", Trim(PortNumber))
            ' Hides the editor before the page is popped, so it does not stay open if the page is
            ' shown again.
            EditorVisible = False
            WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {
                    .Text = "Settings Saved. Allow 15 seconds for the connection test to complete.",
                    .TextColor = "white",
                    .BackgroundColor = "darkgreen"
                    })
        Catch ex As Exception
            ' A failure at any earlier step skips the rest. For example, if Preferences.Set
            ' throws, no pop and no snackbar are sent.
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Sub

End Class
End Namespace
