' Backs a bar of user action buttons. Each button exposes a path-geometry icon string, a
' foreground colour name and an enabled flag, and three status strings describe the current user;
' every setter raises OnPropertyChanged only on a real change. The constructor registers two
' messenger handlers, builds the shared command and runs InitialSetup, which fills the icons and
' disables all five buttons. A RefreshUserActionButtonsMessage runs RefreshUserActionButtons,
' which enables buttons from the current permission record and fetches order counts and clock-in
' state over HTTP. Clicks reach MainButtonClicked through MainButtonCommand with a string id that
' picks the screen to show or the process to start.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports SettingsHelpers

Partial Public Class UserActionButtonsViewModel
    Inherits ViewModels.Base.BaseViewModel

#Region " Bound Properties "
    
    ''' <summary>
    ''' One command serves every button. The bound command parameter string selects the branch in
    ''' MainButtonClicked, so a new button needs only a new Case there.
    ''' </summary>
    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As ICommand)
            ' Object.Equals compares the commands, so assigning the same instance again raises no
            ' notification.
            If Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Filled by RefreshUserActionButtons. With 3 open and 1 settled orders it reads 3, TT_OPEN, a
    ''' middle dot, 1, TT_SETTLED and then TT_ORDER, since exactly one settled order picks the
    ''' singular.
    ''' </summary>
    Private _CurrentUserStatus As String
    Public Property CurrentUserStatus As String
        Get
            Return _CurrentUserStatus
        End Get
        Set(value As String)
            ' The shared String.Equals treats two Nothing values as equal but Nothing and an empty
            ' string as different, so moving from Nothing to an empty string still notifies.
            If String.Equals(_CurrentUserStatus, value) Then Return
            _CurrentUserStatus = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CurrentUserPermissionName As String
    Public Property CurrentUserPermissionName As String
        Get
            Return _CurrentUserPermissionName
        End Get
        Set(value As String)
            If String.Equals(_CurrentUserPermissionName, value) Then Return
            _CurrentUserPermissionName = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CurrentUserName As String
    Public Property CurrentUserName As String
        Get
            Return _CurrentUserName
        End Get
        Set(value As String)
            If String.Equals(_CurrentUserName, value) Then Return
            _CurrentUserName = value
            OnPropertyChanged()
        End Set
    End Property


    ''' <summary>
    ''' Set to 9999 in InitialSetup; nothing shown here reads it.
    ''' </summary>
    Private _UserActionButtonId As Integer
    Public Property UserActionButtonId As Integer
        Get
            Return _UserActionButtonId
        End Get
        Set(value As Integer)
            If _UserActionButtonId = value Then Return
            _UserActionButtonId = value
            OnPropertyChanged()
        End Set
    End Property


    ''' <summary>
    ''' Holds path markup text; InitialSetup assigns it and the refresh leaves it unchanged.
    ''' </summary>
    Private _ManagerButtonIcon As String
    Public Property ManagerButtonIcon As String
        Get
            Return _ManagerButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_ManagerButtonIcon, value) Then Return
            _ManagerButtonIcon = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' A colour name kept as text. RefreshUserActionButtons sets White or Gray to match
    ''' ManagerButtonEnabled.
    ''' </summary>
    Private _ManagerButtonForeground As String
    Public Property ManagerButtonForeground As String
        Get
            Return _ManagerButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_ManagerButtonForeground, value) Then Return
            _ManagerButtonForeground = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' True only when the current permission record has AllowManager set.
    ''' </summary>
    Private _ManagerButtonEnabled As Boolean
    Public Property ManagerButtonEnabled As Boolean
        Get
            Return _ManagerButtonEnabled
        End Get
        Set(value As Boolean)
            If _ManagerButtonEnabled = value Then Return
            _ManagerButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Private _BackOfficeButtonIcon As String
    Public Property BackOfficeButtonIcon As String
        Get
            Return _BackOfficeButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_BackOfficeButtonIcon, value) Then Return
            _BackOfficeButtonIcon = value
            OnPropertyChanged()
        End Set
    End Property

    Private _BackOfficeButtonForeground As String
    Public Property BackOfficeButtonForeground As String
        Get
            Return _BackOfficeButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_BackOfficeButtonForeground, value) Then Return
            _BackOfficeButtonForeground = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Follows AllowBackOffice of the current permission record; a missing record or a Nothing flag
    ''' gives False.
    ''' </summary>
    Private _BackOfficeButtonEnabled As Boolean
    Public Property BackOfficeButtonEnabled As Boolean
        Get
            Return _BackOfficeButtonEnabled
        End Get
        Set(value As Boolean)
            If _BackOfficeButtonEnabled = value Then Return
            _BackOfficeButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Private _HelpButtonIcon As String
    Public Property HelpButtonIcon As String
        Get
            Return _HelpButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_HelpButtonIcon, value) Then Return
            _HelpButtonIcon = value
            OnPropertyChanged()
        End Set
    End Property

    Private _HelpButtonForeground As String
    Public Property HelpButtonForeground As String
        Get
            Return _HelpButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_HelpButtonForeground, value) Then Return
            _HelpButtonForeground = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup sets this False and every refresh sets it True, so Help is usable once the
    ''' first refresh has run.
    ''' </summary>
    Private _HelpButtonEnabled As Boolean
    Public Property HelpButtonEnabled As Boolean
        Get
            Return _HelpButtonEnabled
        End Get
        Set(value As Boolean)
            If _HelpButtonEnabled = value Then Return
            _HelpButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Private _TimeClockButtonIcon As String
    Public Property TimeClockButtonIcon As String
        Get
            Return _TimeClockButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_TimeClockButtonIcon, value) Then Return
            _TimeClockButtonIcon = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each refresh resets this to TT_TIMECLOCK and replaces it with the clock-in time only when
    ''' the user is clocked in, so an earlier clock-in time does not persist.
    ''' </summary>
    Private _TimeClockText As String
    Public Property TimeClockText As String
        Get
            Return _TimeClockText
        End Get
        Set(value As String)
            If String.Equals(_TimeClockText, value) Then Return
            _TimeClockText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Takes three values: Gray when not permitted, White when permitted, and Yellow when the user
    ''' is clocked in.
    ''' </summary>
    Private _TimeClockButtonForeground As String
    Public Property TimeClockButtonForeground As String
        Get
            Return _TimeClockButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_TimeClockButtonForeground, value) Then Return
            _TimeClockButtonForeground = value
            OnPropertyChanged()
        End Set
    End Property

    Private _TimeClockButtonEnabled As Boolean
    Public Property TimeClockButtonEnabled As Boolean
        Get
            Return _TimeClockButtonEnabled
        End Get
        Set(value As Boolean)
            If _TimeClockButtonEnabled = value Then Return
            _TimeClockButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Private _LogoutButtonIcon As String
    Public Property LogoutButtonIcon As String
        Get
            Return _LogoutButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_LogoutButtonIcon, value) Then Return
            _LogoutButtonIcon = value
            OnPropertyChanged()
        End Set
    End Property

    Private _LogoutButtonForeground As String
    Public Property LogoutButtonForeground As String
        Get
            Return _LogoutButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_LogoutButtonForeground, value) Then Return
            _LogoutButtonForeground = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Disabled by InitialSetup and enabled by each refresh. LogoutButtonForeground is never
    ''' recoloured, so it stays White.
    ''' </summary>
    Private _LogoutButtonEnabled As Boolean
    Public Property LogoutButtonEnabled As Boolean
        Get
            Return _LogoutButtonEnabled
        End Get
        Set(value As Boolean)
            If _LogoutButtonEnabled = value Then Return
            _LogoutButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

#End Region

#Region " Initial Setup "

    ''' <summary>
    ''' Registrations come first so messages sent right after construction are handled.
    ''' WeakReferenceMessenger keeps only a weak reference to this instance, so the registrations
    ''' alone do not keep it alive.
    ''' </summary>
    Public Sub New()
        Try
            ' The handler ignores its arguments and reruns InitialSetup, which returns every
            ' button to disabled until the next refresh message.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, m) InitialSetup())
            ' An async lambda, so the sender does not wait for the HTTP calls; their exceptions
            ' are caught and logged inside RefreshUserActionButtons.
            WeakReferenceMessenger.Default.Register(Of RefreshUserActionButtonsMessage)(Me, Async Sub() Await RefreshUserActionButtons())
            ' A failure in either registration skips this line, leaving MainButtonCommand as
            ' Nothing, and the catch only logs it.
            MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the bar to its starting state. It is called by the constructor and by
    ''' ViewModelInitialSetupMessage, and it leaves the user status strings untouched.
    ''' </summary>
    Public Sub InitialSetup()

        Try
            ManagerButtonIcon = "F1 M 28.9373,23.064C 27.9267,19.2986 25.58,16.0707 22.416,14.0267L 22.2027,13.8987C 21.1707,13.252 20.0293,12.7147 18.848,12.3493C 20.44,11.08 21.4507,9.12134 21.4507,6.92664C 21.4507,5.55334 21.04,4.28131 20.352,3.20398L 20.3653,3.20398C 19.1373,1.27734 16.98,0 14.5213,0C 12.064,0 9.90933,1.27734 8.68,3.20398L 8.69467,3.20398C 8.00667,4.28131 7.596,5.55334 7.596,6.92664C 7.596,9.12134 8.60667,11.08 10.1987,12.3493C 9.016,12.7147 7.89733,13.252 6.84267,13.8987L 6.62667,14.0267C 3.48533,16.0707 1.14133,19.2986 0.130667,23.064C 0.044,23.3653 0,23.6653 0,23.9866C 0,25.924 1.592,27.516 3.52933,27.516L 12.9093,27.516L 25.5173,27.516C 27.4733,27.516 29.0453,25.924 29.0453,23.9866C 29.0453,23.6653 29,23.3653 28.9373,23.064 Z "
            ManagerButtonForeground = "White"
            BackOfficeButtonIcon = "M15.583,15.917l1.648-10.779C16.692,5.056,16.145,5,15.583,5C9.554,5,4.666,9.888,4.666,15.917c0,6.029,4.888,10.917,10.917,10.917S26.5,21.946,26.5,15.917c0-0.256-0.021-0.507-0.038-0.759L15.583,15.917zM19.437,3.127l-1.648,10.779l10.879-0.759C28.313,8.026,24.436,3.886,19.437,3.127z"
            BackOfficeButtonForeground = "White"
            HelpButtonIcon = "M4.834,4.834L4.833,4.833c-5.889,5.892-5.89,15.443,0.001,21.334s15.44,5.888,21.33-0.002c5.891-5.891,5.893-15.44,0.002-21.33C20.275-1.056,10.725-1.056,4.834,4.834zM25.459,5.542c0.833,0.836,1.523,1.757,2.104,2.726l-4.08,4.08c-0.418-1.062-1.053-2.06-1.912-2.918c-0.859-0.859-1.857-1.494-2.92-1.913l4.08-4.08C23.7,4.018,24.622,4.709,25.459,5.542zM10.139,20.862c-2.958-2.968-2.959-7.758-0.001-10.725c2.966-2.957,7.756-2.957,10.725,0c2.954,2.965,2.955,7.757-0.001,10.724C17.896,23.819,13.104,23.817,10.139,20.862zM5.542,25.459c-0.833-0.837-1.524-1.759-2.105-2.728l4.081-4.081c0.418,1.063,1.055,2.06,1.914,2.919c0.858,0.859,1.855,1.494,2.917,1.913l-4.081,4.081C7.299,26.982,6.379,26.292,5.542,25.459zM8.268,3.435l4.082,4.082C11.288,7.935,10.29,8.571,9.43,9.43c-0.858,0.859-1.494,1.855-1.912,2.918L3.436,8.267c0.58-0.969,1.271-1.89,2.105-2.727C6.377,4.707,7.299,4.016,8.268,3.435zM22.732,27.563l-4.082-4.082c1.062-0.418,2.061-1.053,2.919-1.912c0.859-0.859,1.495-1.857,1.913-2.92l4.082,4.082c-0.58,0.969-1.271,1.891-2.105,2.728C24.623,26.292,23.701,26.983,22.732,27.563z"
            HelpButtonForeground = "White"
            TimeClockButtonIcon = "M 14.6667,3.05176e-005C 6.56641,3.05176e-005 0,6.56635 0,14.6667C 0,22.7669 6.56641,29.3333 14.6667,29.3333C 22.7669,29.3333 29.3333,22.7669 29.3333,14.6667C 29.3333,6.56635 22.7669,3.05176e-005 14.6667,3.05176e-005 Z M 15.8125,13.521L 15.8125,3.58994L 13.5208,3.58994L 13.5208,15.8126L 14.9727,15.8126L 15.8125,15.8126L 25.056,15.8126L 25.056,13.521L 15.8125,13.521 Z "
            ' TT_TIMECLOCK is the label shown while the user is not clocked in;
            ' RefreshUserActionButtons restores it on every run.
            TimeClockText = TT_TIMECLOCK
            TimeClockButtonForeground = "White"
            LogoutButtonIcon = "M24.875,15.334v-4.876c0-4.894-3.981-8.875-8.875-8.875s-8.875,3.981-8.875,8.875v4.876H5.042v15.083h21.916V15.334H24.875zM10.625,10.458c0-2.964,2.411-5.375,5.375-5.375s5.375,2.411,5.375,5.375v4.876h-10.75V10.458zM18.272,26.956h-4.545l1.222-3.667c-0.782-0.389-1.324-1.188-1.324-2.119c0-1.312,1.063-2.375,2.375-2.375s2.375,1.062,2.375,2.375c0,0.932-0.542,1.73-1.324,2.119L18.272,26.956z"
            LogoutButtonForeground = "White"

            UserActionButtonId = 9999

            ' All five buttons start disabled, but their foregrounds stay White until a refresh
            ' sets Gray for the ones not permitted.
            ManagerButtonEnabled = False
            BackOfficeButtonEnabled = False
            HelpButtonEnabled = False
            TimeClockButtonEnabled = False
            LogoutButtonEnabled = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
#End Region

#Region " Refresh "

    ''' <summary>
    ''' Runs in this order: permission-based enabling, then two awaited order counts, then the
    ''' permission and user names, then the clock-in lookup. A throw part way keeps every property
    ''' already assigned.
    ''' </summary>
    Private Async Function RefreshUserActionButtons() As Task

        Try

            TimeClockText = TT_TIMECLOCK

            ' Manager
            ManagerButtonEnabled = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUser.CurrentPermissionId).Select(Function(x) x.AllowManager.GetValueOrDefault()).DefaultIfEmpty(False).FirstOrDefault()
            ' Must follow the enabled assignment above because it reads the new value.
            ManagerButtonForeground = If(ManagerButtonEnabled = True, "White", "Gray")
            ' Same lookup as the manager line. Where filters by CurrentPermissionId and
            ' GetValueOrDefault turns a Nothing flag into False. DefaultIfEmpty(False) gives False
            ' when no record matches, and FirstOrDefault takes the first record if several share
            ' the id. For example, a permission id with no record gives False and then Gray.
            BackOfficeButtonEnabled = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUser.CurrentPermissionId).Select(Function(x) x.AllowBackOffice.GetValueOrDefault()).DefaultIfEmpty(False).FirstOrDefault()
            BackOfficeButtonForeground = If(BackOfficeButtonEnabled = True, "White", "Gray")
            ' Help needs no permission, so the next line always yields White.
            HelpButtonEnabled = True
            HelpButtonForeground = If(HelpButtonEnabled = True, "White", "Gray")
            TimeClockButtonEnabled = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUser.CurrentPermissionId).Select(Function(x) x.AllowTimeClock.GetValueOrDefault()).DefaultIfEmpty(False).FirstOrDefault()
            TimeClockButtonForeground = If(TimeClockButtonEnabled = True, "White", "Gray")
            LogoutButtonEnabled = True

            ' Top Status
            Dim OpenOrdersCount = Await HttpClient.UserOpenOrdersCount(CurrentUser.UserId)
            ' The two counts are awaited one after the other, so the status text waits for both
            ' calls.
            Dim SettledOrdersCount = Await HttpClient.UserSettledOrdersCount(CurrentUser.UserId)
            CurrentUserStatus = OpenOrdersCount & " " & TT_OPEN & " · " & SettledOrdersCount & " " & TT_SETTLED & " " & If(SettledOrdersCount = 1, TT_ORDER, TT_ORDERS)
            ' Falls back to the literal "Permission Error" when the permission list has no record
            ' for the current permission id.
            CurrentUserPermissionName = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUser.CurrentPermissionId).Select(Function(x) x.Permission1).DefaultIfEmpty("Permission Error").FirstOrDefault()
            CurrentUserName = CurrentUser.FullNameFirstLast

            ' The clock-in calls run only when the time clock is permitted; otherwise the text
            ' stays TT_TIMECLOCK and the colour stays Gray.
            If TimeClockButtonEnabled = True Then
                Dim IsClockedIn = Await HttpClient.UserIsClockedIn(CurrentUser.UserId)
                If IsClockedIn = True Then
                    Dim ClockInDateTime = Await HttpClient.UserClockInDateTime(CurrentUser.UserId)
                    TimeClockButtonForeground = "Yellow"
                    ' The "h:mm tt" format gives a 12-hour time without a leading zero, so 14:05
                    ' shows as 2:05 followed by the current culture's PM designator.
                    TimeClockText = TT_IN & " " & ClockInDateTime.ToString("h:mm tt")
                End If
            End If

        Catch ex As Exception
            ' If the HTTP calls fail, the log entry is written and the buttons keep the enabled
            ' states set above.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Invoked through MainButtonCommand with the button's parameter string.
    ''' </summary>
    Private Async Function MainButtonClicked(id As String) As Task
        Try
            ' Runs before the id is checked, so an unrecognised id still hides the centre screens
            ' and shows nothing else.
            ServiceReferences.MainWindowRef().HideCenterScreens()
            ' ToLower makes the ids case-insensitive. A Nothing id throws here, and the catch
            ' below logs it.
            Select Case id.ToLower()
                Case "manager"
                    ServiceReferences.ManagerRef().HideAllScreens()
                    ServiceReferences.ManagerRef().ShowLogo()
                    ' Preselects the CASHDRAWERS button only when the current permission allows a
                    ' drawer reset, and this happens before the manager screen is made visible.
                    If CurrentUser.CurrentPermission.ManagerResetDrawer = True Then
                        Await ServiceReferences.ManagerRef().SelectButtonById("CASHDRAWERS")
                    End If
                    ServiceReferences.MainWindowRef().ManagerVisible = True
                Case "backoffice"
                    ' With a debugger attached it starts the fixed debug build; otherwise it
                    ' starts BackOffice.exe beside this assembly. The argument is "bo" followed by
                    ' LoginId, so LoginId 1234 passes "bo1234".
                    Process.Start(If(Debugger.IsAttached, "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\BackOffice\bin\Debug\backoffice.exe", AppPath() & "\BackOffice.exe"), "bo" & CurrentUser.LoginId)
                Case "logout"
                    Await ServiceReferences.MainWindowRef().LoginShowHide(True)
                Case "timeclock"
                    ' SetUser is awaited before the time clock is made visible, so the screen
                    ' opens with the user already loaded.
                    Await ServiceReferences.TimeClockRef().SetUser()
                    ServiceReferences.MainWindowRef().TimeClockVisible = True
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the folder of the executing assembly without a trailing separator. Callers append a
    ''' backslash, and if the lookup fails it returns an empty string, so the path becomes just
    ''' "\BackOffice.exe".
    ''' </summary>
    Public Function AppPath() As String
        Try
            Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

End Class
