' View model behind the login screen, split across partial files that add the login flows. The
' constructor wires commands and messenger handlers, then starts InitialSetup without awaiting it;
' a ViewModelInitialSetupMessage runs that setup again. Most properties below raise
' PropertyChanged only when the new value differs, and the panel flags decide which login controls
' the view shows. Shutdown, sync and program-info actions leave this class as
' WeakReferenceMessenger messages.
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports PosExtensionsStandard
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports Xamarin.Forms
Imports System.Windows.Input
Imports Syncfusion.XForms.PopupLayout
Partial Public Class LoginViewModel
    Inherits BaseViewModel
    ''' <summary>
    ''' Login buttons returned by the server in InitialSetup; SetDefaultLoginMethod reads them in
    ''' order. Nothing until that first fetch completes.
    ''' </summary>
    Private loginButtons As IEnumerable(Of LormeTia.uiLoginButton)

    ''' <summary>
    ''' Every Register call uses Me as the recipient; WeakReferenceMessenger keeps only a weak
    ''' reference to it, so these registrations do not keep the view model alive.
    ''' </summary>
    Public Sub New()

        Try
            'Show new PosMobile release info
            ProgramInfoCommand = New RelayCommand(Sub()
                                                      ' Asks, by message, for the about-info page to be
                                                      ' pushed; navigation happens in whichever recipient
                                                      ' handles XamarinPushMessage.
                                                      Dim Message As New XamarinPushMessage With {
                                                         .PageType = XamarinPageType.AboutInfoPage
                                                     }
                                                      WeakReferenceMessenger.Default.Send(Message)
                                                  End Sub)

            WeakReferenceMessenger.Default.Register(Of XamarinNewReleaseMessage)(Me, Sub(r, x)
                                                                                         ' UpdateAvailable True turns the program-info button
                                                                                         ' Firebrick; False restores the theme colour.
                                                                                         SetProgramInfoButtonColor(x.UpdateAvailable)
                                                                                     End Sub)

            'Initial Setup
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                             ' The handler is an Async Sub, so the sender does
                                                                                             ' not wait for setup; InitialSetup logs its own
                                                                                             ' exceptions.
                                                                                             Await InitialSetup()
                                                                                         End Sub)


            'Cloud sync message
            '------------------
            'SYNC STARTED
            'SYNC FINISHED
            WeakReferenceMessenger.Default.Register(Of SyncDataMessage)(Me, Sub(r, x)
                                                                                ' SyncData shows the banner itself before requesting
                                                                                ' a reload; this handler lets a later
                                                                                ' SyncDataMessage hide it again.
                                                                                SyncDataMessageVisible = x.IsVisible
                                                                            End Sub)

            'Tablet settings message
            WeakReferenceMessenger.Default.Register(Of MessengerTitleBar)(Me, Sub(r, x)
                                                                                 TitleBarButtonClicked(x)
                                                                             End Sub)


            'Hide the tablet settings icons
            WeakReferenceMessenger.Default.Register(Of HideTabletSettingsMessage)(Me, Sub(r, x)

                                                                                          ' Only hides; ShowTabletSettingsCommand toggles the
                                                                                          ' flag back.
                                                                                          TabletSettingsVisible = False

                                                                                      End Sub)

            'Database sync
            UpdateDatabaseCommand = New RelayCommand(Sub()
                                                         ' Shows the sync banner and requests a data reload
                                                         ' through SyncData.
                                                         SyncData()
                                                     End Sub)

            'Connection settings
            ShowConnectionSettingsCommand = New RelayCommand(Sub()
                                                                 ' Connection settings are opened by the message's
                                                                 ' recipient; this class only sends the request.
                                                                 WeakReferenceMessenger.Default.Send(New ShowConnectionSettings())
                                                             End Sub)

            'Hide the demo user settings
            HideDemoUserMessageCommand = New RelayCommand(Sub()
                                                              HideDemoUserMessage()
                                                          End Sub)

            'Shutdown related
            ShutdownCommand = New RelayCommand(Of Object)(Sub(x)
                                                              ' The command parameter is cast to Integer: "2"
                                                              ' becomes 2 (reboot), and a missing parameter
                                                              ' becomes 0, which shows the shutdown buttons.
                                                              ShutdownButtonClicked(CType(x, Integer))
                                                          End Sub)

            ' In this overload the first lambda argument is the command parameter and the second
            ' the cancellation token, so r carries the button ID; for example, "100" becomes 100
            ' and submits the PIN. Returning the Task lets the command track the running login.
            NumberPadLoginButtonCommand = New AsyncRelayCommand(Of Object)(Function(r, x) NumberPadLoginButtonClicked(CType(r, Integer)))

            ShowTabletSettingsCommand = New RelayCommand(Of String)(Sub(x)
                                                                        ' The string parameter is ignored; each execution
                                                                        ' flips the settings icons between shown and hidden.
                                                                        TabletSettingsVisible = Not TabletSettingsVisible
                                                                    End Sub)

            ' Not awaited, so the constructor returns while the login buttons are still loading.
            ' InitialSetup's own Try catches its errors rather than this block.
            InitialSetup()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#Region "Fields and properties"

    ''' <summary>
    ''' Typed PIN; the number pad adds digits only while it is shorter than seven characters.
    ''' </summary>
    Private _numberPadText As String
    Public Property NumberPadText() As String
        Get
            Return _numberPadText
        End Get
        Set(ByVal value As String)
            ' String.Equals treats Nothing and "" as different, so clearing a field that was never
            ' set still runs the mask update.
            If String.Equals(_numberPadText, value) = False Then
                _numberPadText = value

                NumberPadTextStarred = ""
                ' Rebuilds the mask with one ● per character; for example, "4071" gives "●●●●".
                ' Each append goes through the NumberPadTextStarred setter.
                If Len(_numberPadText) > 0 Then
                    For M = 1 To _numberPadText.Length
                        NumberPadTextStarred += "●"
                    Next
                Else
                    NumberPadTextStarred = ""
                End If

                ' Notifies for NumberPadText and again for the finished mask.
                OnPropertyChanged()
                OnPropertyChanged("NumberPadTextStarred")
            End If
        End Set
    End Property


    Private _ProgramInfoButtonColor As Xamarin.Forms.Color
    Public Property ProgramInfoButtonColor() As Xamarin.Forms.Color
        Get
            Return _ProgramInfoButtonColor
        End Get
        Set(ByVal value As Xamarin.Forms.Color)
            ' Color is a value type whose = compares its components, so assigning the same colour
            ' again raises nothing.
            If _ProgramInfoButtonColor = value Then Return
            _ProgramInfoButtonColor = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Mask shown instead of the PIN; written by the NumberPadText setter, one ● per digit.
    ''' </summary>
    Private _NumberPadTextStarred As String
    Public Property NumberPadTextStarred() As String
        Get
            Return _NumberPadTextStarred
        End Get
        Set(ByVal value As String)
            If String.Equals(_NumberPadTextStarred, value) = False Then
                _NumberPadTextStarred = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' One error text shared by every login method, not only the number pad; it is shown while
    ''' NumberPadLoginErrorVisible is True.
    ''' </summary>
    Private _NumberPadLoginErrorText As String
    Public Property NumberPadLoginErrorText() As String
        Get
            Return _NumberPadLoginErrorText
        End Get
        Set(ByVal value As String)
            If String.Equals(_NumberPadLoginErrorText, value) = False Then
                _NumberPadLoginErrorText = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toggled by ShowTabletSettingsCommand and forced False by HideTabletSettingsMessage.
    ''' </summary>
    Private _TabletSettingsVisible As Boolean
    Public Property TabletSettingsVisible() As Boolean
        Get
            Return _TabletSettingsVisible
        End Get
        Set(ByVal value As Boolean)
            If _TabletSettingsVisible = value Then Return
            _TabletSettingsVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Set True by SyncData and updated by each SyncDataMessage.
    ''' </summary>
    Private _SyncDataMessageVisible As Boolean
    Public Property SyncDataMessageVisible() As Boolean
        Get
            Return _SyncDataMessageVisible
        End Get
        Set(ByVal value As Boolean)
            If _SyncDataMessageVisible = value Then Return
            _SyncDataMessageVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _LoginEnableWindowsRebootButton As Boolean
    Public Property LoginEnableWindowsRebootButton() As Boolean
        Get
            Return _LoginEnableWindowsRebootButton
        End Get
        Set(ByVal value As Boolean)
            If _LoginEnableWindowsRebootButton = value Then Return
            _LoginEnableWindowsRebootButton = value
            OnPropertyChanged()
        End Set
    End Property

    Private _LoginEnableWindowsShutdownButton As Boolean
    Public Property LoginEnableWindowsShutdownButton() As Boolean
        Get
            Return _LoginEnableWindowsShutdownButton
        End Get
        Set(ByVal value As Boolean)
            If _LoginEnableWindowsShutdownButton = value Then Return
            _LoginEnableWindowsShutdownButton = value
            OnPropertyChanged()
        End Set
    End Property


    Private _DefaultUserMessageVisible As Boolean
    Public Property DefaultUserMessageVisible() As Boolean
        Get
            Return _DefaultUserMessageVisible
        End Get
        Set(ByVal value As Boolean)
            If _DefaultUserMessageVisible = value Then Return
            _DefaultUserMessageVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowTabletSettingsCommand As ICommand
    Public Property ShowTabletSettingsCommand() As ICommand
        Get
            Return _ShowTabletSettingsCommand
        End Get
        Set(ByVal value As ICommand)
            ' Object.Equals handles Nothing on either side before comparing the command objects.
            If Object.Equals(_ShowTabletSettingsCommand, value) Then Return
            _ShowTabletSettingsCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _XShutdownConfirmationCommand As RelayCommand
    Public Property XShutdownConfirmationCommand() As RelayCommand
        Get
            Return _XShutdownConfirmationCommand
        End Get
        Set(ByVal value As RelayCommand)
            If Object.Equals(_XShutdownConfirmationCommand, value) Then Return
            _XShutdownConfirmationCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _UpdateDatabaseCommand As RelayCommand
    Public Property UpdateDatabaseCommand() As RelayCommand
        Get
            Return _UpdateDatabaseCommand
        End Get
        Set(ByVal value As RelayCommand)
            If Object.Equals(_UpdateDatabaseCommand, value) Then Return
            _UpdateDatabaseCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ProgramInfoCommand As ICommand
    Public Property ProgramInfoCommand() As ICommand
        Get
            Return _ProgramInfoCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ProgramInfoCommand, value) Then Return
            _ProgramInfoCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShutdownCommand As ICommand
    Public Property ShutdownCommand() As ICommand
        Get
            Return _ShutdownCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShutdownCommand, value) Then Return
            _ShutdownCommand = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Exposes the asynchronous command interface, so callers can await or observe the running
    ''' login task.
    ''' </summary>
    Private _NumberPadLoginButtonCommand As IAsyncRelayCommand
    Public Property NumberPadLoginButtonCommand() As IAsyncRelayCommand
        Get
            Return _NumberPadLoginButtonCommand
        End Get
        Set(ByVal value As IAsyncRelayCommand)
            If Object.Equals(_NumberPadLoginButtonCommand, value) Then Return
            _NumberPadLoginButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowConnectionSettingsCommand As RelayCommand
    Public Property ShowConnectionSettingsCommand() As RelayCommand
        Get
            Return _ShowConnectionSettingsCommand
        End Get
        Set(ByVal value As RelayCommand)
            If Object.Equals(_ShowConnectionSettingsCommand, value) Then Return
            _ShowConnectionSettingsCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _HideDemoUserMessageCommand As RelayCommand
    Public Property HideDemoUserMessageCommand() As RelayCommand
        Get
            Return _HideDemoUserMessageCommand
        End Get
        Set(ByVal value As RelayCommand)
            If Object.Equals(_HideDemoUserMessageCommand, value) Then Return
            _HideDemoUserMessageCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SplashImage As Byte()
    Public Property SplashImage() As Byte()
        Get
            Return _SplashImage
        End Get
        Set(ByVal value As Byte())
            ' Arrays do not override Equals, so this compares references. A new array with the
            ' same bytes still notifies, while changing bytes inside the current array does not.
            If Object.Equals(_SplashImage, value) Then Return
            _SplashImage = value
            OnPropertyChanged()
        End Set
    End Property

    Private _LoginMethodPathColumnSpan As Integer = 6
    Public Property LoginMethodPathColumnSpan() As Integer
        Get
            Return _LoginMethodPathColumnSpan
        End Get
        Set(ByVal value As Integer)
            If _LoginMethodPathColumnSpan = value Then Return
            _LoginMethodPathColumnSpan = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' 1 is PIN, 2 card, 3 username and password, 4 fingerprint and 5 iButton, as set by button IDs
    ''' 201 to 205. SelectDefaultLoginMethod may also assign the registry value directly.
    ''' </summary>
    Private _CurrentLoginMethod As Integer
    Public Property CurrentLoginMethod() As Integer
        Get
            Return _CurrentLoginMethod
        End Get
        Set(ByVal value As Integer)
            If _CurrentLoginMethod = value Then Return
            _CurrentLoginMethod = value
            OnPropertyChanged()
        End Set
    End Property

    Private _WebBrowserURL As String

    Public Property WebBrowserURL() As String
        Get
            Return _WebBrowserURL
        End Get
        Set(ByVal value As String)
            If String.Equals(_WebBrowserURL, value) = False Then
                _WebBrowserURL = value
                OnPropertyChanged()
            End If
        End Set
    End Property

#End Region


    'Global Property
    Private _CurrentUserStatus As UserLoginStatus
    ''' <summary>
    ''' Result of the last login request. InitialSetup resets it to an empty UserLoginStatus, and
    ''' UserLogin sets it to Nothing when the main-window step fails. The PIN and keyboard logins
    ''' read Nothing as a not-found code.
    ''' </summary>
    Public Property CurrentUserStatus() As UserLoginStatus
        Get
            Return _CurrentUserStatus
        End Get
        Set(ByVal value As UserLoginStatus)
            If Object.Equals(_CurrentUserStatus, value) = False Then
                _CurrentUserStatus = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Entered user name; KeyboardLogin treats Nothing and "" alike as missing and clears it after
    ''' a successful login.
    ''' </summary>
    Private _UsernameText As String
    Public Property UsernameText() As String
        Get
            Return _UsernameText
        End Get
        Set(ByVal value As String)
            If String.Equals(_UsernameText, value) = False Then
                _UsernameText = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cleared together with an empty SetLoginPasswordMessage, in ClearFields and after a wrong
    ''' password, so listeners to that message reset too.
    ''' </summary>
    Private _PasswordText As String
    Public Property PasswordText() As String
        Get
            Return _PasswordText
        End Get
        Set(ByVal value As String)
            If String.Equals(_PasswordText, value) = False Then
                _PasswordText = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private _PasswordTextStarred As String
    Public Property PasswordTextStarred() As String
        Get
            Return _PasswordTextStarred
        End Get
        Set(ByVal value As String)
            If String.Equals(_PasswordTextStarred, value) = False Then
                _PasswordTextStarred = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Title above the active login panel, rebuilt from the TT_ text values each time a panel is
    ''' chosen; InitialSetup starts it at "PIN LOGIN".
    ''' </summary>
    Private _HeaderText As String
    Public Property HeaderText() As String
        Get
            Return _HeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_HeaderText, value) = False Then
                _HeaderText = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden at the start of every button press, by ClearFields and by HideAllLoginMethods; each
    ''' failed login path sets it True.
    ''' </summary>
    Private _NumberPadLoginErrorVisible As Boolean
    Public Property NumberPadLoginErrorVisible() As Boolean
        Get
            Return _NumberPadLoginErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _NumberPadLoginErrorVisible = value Then Return
            _NumberPadLoginErrorVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Reset to False by InitialSetup.
    ''' </summary>
    Private _DemoVersionVisible As Boolean
    Public Property DemoVersionVisible() As Boolean
        Get
            Return _DemoVersionVisible
        End Get
        Set(ByVal value As Boolean)
            If _DemoVersionVisible = value Then Return
            _DemoVersionVisible = value
            OnPropertyChanged()
        End Set
    End Property


    ''' <summary>
    ''' Toggled by the title-bar shutdown button, set by ShutdownButtonClicked 0 and 4, and reset to
    ''' False by InitialSetup.
    ''' </summary>
    Private _ShutdownVisible As Boolean
    Public Property ShutdownVisible() As Boolean
        Get
            Return _ShutdownVisible
        End Get
        Set(ByVal value As Boolean)
            If _ShutdownVisible = value Then Return
            _ShutdownVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SplashImageVisible As Boolean
    Public Property SplashImageVisible() As Boolean
        Get
            Return _SplashImageVisible
        End Get
        Set(ByVal value As Boolean)
            If _SplashImageVisible = value Then Return
            _SplashImageVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _PowerButtonVisible As Boolean
    Public Property PowerButtonVisible() As Boolean
        Get
            Return _PowerButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _PowerButtonVisible = value Then Return
            _PowerButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _WebBrowserVisible As Boolean
    Public Property WebBrowserVisible() As Boolean
        Get
            Return _WebBrowserVisible
        End Get
        Set(ByVal value As Boolean)
            If _WebBrowserVisible = value Then Return
            _WebBrowserVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The five panel flags, NumberPadVisible through iButtonVisible, are all cleared by
    ''' HideAllLoginMethods before a button from 201 to 205 sets one, so after a switch exactly one
    ''' panel is shown.
    ''' </summary>
    Private _NumberPadVisible As Boolean
    Public Property NumberPadVisible() As Boolean
        Get
            Return _NumberPadVisible
        End Get
        Set(ByVal value As Boolean)
            If _NumberPadVisible = value Then Return
            _NumberPadVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _KeyboardVisible As Boolean
    Public Property KeyboardVisible() As Boolean
        Get
            Return _KeyboardVisible
        End Get
        Set(ByVal value As Boolean)
            If _KeyboardVisible = value Then Return
            _KeyboardVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CardVisible As Boolean
    Public Property CardVisible() As Boolean
        Get
            Return _CardVisible
        End Get
        Set(ByVal value As Boolean)
            If _CardVisible = value Then Return
            _CardVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FingerprintVisible As Boolean
    Public Property FingerprintVisible() As Boolean
        Get
            Return _FingerprintVisible
        End Get
        Set(ByVal value As Boolean)
            If _FingerprintVisible = value Then Return
            _FingerprintVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _iButtonVisible As Boolean
    Public Property iButtonVisible() As Boolean
        Get
            Return _iButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _iButtonVisible = value Then Return
            _iButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _NumberPadButtonVisible As Boolean
    Public Property NumberPadButtonVisible() As Boolean
        Get
            Return _NumberPadButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _NumberPadButtonVisible = value Then Return
            _NumberPadButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _KeyboardButtonVisible As Boolean
    Public Property KeyboardButtonVisible() As Boolean
        Get
            Return _KeyboardButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _KeyboardButtonVisible = value Then Return
            _KeyboardButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CardButtonVisible As Boolean
    Public Property CardButtonVisible() As Boolean
        Get
            Return _CardButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CardButtonVisible = value Then Return
            _CardButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FingerprintButtonVisible As Boolean
    Public Property FingerprintButtonVisible() As Boolean
        Get
            Return _FingerprintButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _FingerprintButtonVisible = value Then Return
            _FingerprintButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _iButtonButtonVisible As Boolean
    Public Property iButtonButtonVisible() As Boolean
        Get
            Return _iButtonButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _iButtonButtonVisible = value Then Return
            _iButtonButtonVisible = value
            OnPropertyChanged()
        End Set
    End Property


    Private _LoginButtonsVisible As Boolean
    Public Property LoginButtonsVisible() As Boolean
        Get
            Return _LoginButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoginButtonsVisible = value Then Return
            _LoginButtonsVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SplashImageAspect As Aspect
    Public Property SplashImageAspect() As Aspect
        Get
            Return _SplashImageAspect
        End Get
        Set(ByVal value As Aspect)
            If _SplashImageAspect = value Then Return
            _SplashImageAspect = value
            OnPropertyChanged()
        End Set
    End Property

#Region "Methods"


    ''' <summary>
    ''' False parses the theme colour string AppTheme.AppThemeDark with ColorTypeConverter; True
    ''' uses Firebrick to flag an available update. If the string cannot be converted, the exception
    ''' is logged and the colour stays as it was.
    ''' </summary>
    Private Sub SetProgramInfoButtonColor(newRelease As Boolean)
        Try
            Dim convertColor = New ColorTypeConverter
            If newRelease = False Then
                ProgramInfoButtonColor = convertColor.ConvertFromInvariantString(AppTheme.AppThemeDark)
            Else
                ProgramInfoButtonColor = Xamarin.Forms.Color.Firebrick
            End If
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SetSplashImage()
    End Sub

    ''' <summary>
    ''' Resets all typed credentials and the error before a login panel is switched. The
    ''' SetLoginPasswordMessage carries the empty password to whichever listeners receive that
    ''' message.
    ''' </summary>
    Public Sub ClearFields()
        Try
            NumberPadText = ""
            UsernameText = ""
            PasswordText = ""
            WeakReferenceMessenger.Default.Send(New SetLoginPasswordMessage With {.Password = ""})
            NumberPadLoginErrorVisible = False
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error and all five panel flags; callers then show the one panel they want.
    ''' </summary>
    Private Sub HideAllLoginMethods()
        Try
            NumberPadLoginErrorVisible = False
            NumberPadVisible = False
            KeyboardVisible = False
            CardVisible = False
            FingerprintVisible = False
            iButtonVisible = False
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 0 shows and 4 hides the shutdown buttons. 1 to 3 send a ShutdownMessage whose ShutdownType
    ''' selects closing the app, rebooting or shutting down, and the recipient carries it out. Other
    ''' IDs do nothing.
    ''' </summary>
    Private Sub ShutdownButtonClicked(buttonId As Integer)
        Try

            Select Case buttonId
                Case 0 'Show Shutdown Buttons
                    ShutdownVisible = True

                Case 1 'Close App
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage With {.ShutdownType = eShutDown.CloseApp})


                Case 2 'Reboot Pc
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage With {.ShutdownType = eShutDown.RebootWindows})

                Case 3 'Shutdown Pc
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage With {.ShutdownType = eShutDown.ShutdownWindows})


                Case 4 'Hide Shutdown Buttons
                    ShutdownVisible = False
            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SyncData()
        Try
            ' The banner flag is set before ReloadData is sent, and Send calls recipients
            ' synchronously, so the flag is already True while they run.
            SyncDataMessageVisible = True
            WeakReferenceMessenger.Default.Send(New ReloadData())

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub HideDemoUserMessage()
        Try

            ' Stores "1" as HideDemoMessage under GeneralSettings\Version9, so the choice persists
            ' beyond this session.
            SettingsHelpers.RegistryHelpers.RegWrite("GeneralSettings\Version9", "HideDemoMessage", "1")
            SetSplashImage()

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub TitleBarButtonClicked(ByVal action As LormeTia.MessengerTitleBar)
        Try

            ' Only LoginShutdownButtonClicked is handled; each click flips ShutdownVisible, so two
            ' clicks restore the previous state.
            Select Case action.MessageType
                Case LormeTia.eMessengerTitleBar.LoginShutdownButtonClicked
                    ShutdownVisible = Not ShutdownVisible

            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Receives the popup itself as its argument and opens it with Show(False); failures are
    ''' logged.
    ''' </summary>
    Private Sub XShutDownClicked(ByVal popupLayout As SfPopupLayout)
        Try
            popupLayout.Show(False)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region


End Class
