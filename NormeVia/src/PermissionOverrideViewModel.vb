' Holds the bound state of the permission override dialog and decides whether the user who logs in
' on it may grant the requested permission. Each property setter returns early when the value is
' unchanged and raises PropertyChanged only on a real change. The constructor wires the two
' commands and starts InitialSetup to load the login buttons. StartOver(permission) then resets
' the countdown and Dataservice.PermissionOverrideValue, stores the permission name and picks the
' default login method. A login accepted in the login part reaches ValidLoginCheckPermission,
' which searches the override user's mapped Permission records for a True Boolean property with
' that name, grants and closes on success, and logs the outcome either way; the cancel button or a
' countdown reaching zero also closes.
Imports System.Reflection
Imports System.Threading.Tasks
Imports PosExtensions
Imports PosExtensions.Utilities
Imports LormeTia
Imports LormeTia.Enums
Imports Xamarin.Essentials
Imports SettingsHelpers
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging

Partial Public Class PermissionOverrideViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Login buttons from the server; their order decides which enabled method
    ''' SetDefaultLoginMethod shows first.
    ''' </summary>
    Dim loginButtons As IEnumerable(Of uiLoginButton)
    ''' <summary>
    ''' The raw permission string from StartOver, which must equal a Permission property name, so it
    ''' is kept apart from the display text in PermissionDescription.
    ''' </summary>
    Private permissionName As String

    ''' <summary>
    ''' Countdown for closing the dialog, counted down by closeWindowTimer_Tick and reset to 25 by
    ''' StartOver.
    ''' </summary>
    Private _SecondsToClose As Integer = 25
    Public Property SecondsToClose() As Integer
        Get
            Return _SecondsToClose
        End Get
        Set(ByVal value As integer)
            If _SecondsToClose = value Then
                Return
            End If
            _SecondsToClose = value
            OnPropertyChanged()
        End Set
    End Property


    Private _MainButtonCommand As IAsyncRelayCommand
    Public Property MainButtonCommand() As IAsyncRelayCommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As IAsyncRelayCommand)
            If Object.Equals(_MainButtonCommand, value) Then
                Return
            End If
            _MainButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _PermissionDescription As String
    Public Property PermissionDescription() As String
        Get
            Return _PermissionDescription
        End Get
        Set(ByVal value As String)
            If String.Equals(_PermissionDescription, value, StringComparison.Ordinal) Then
                Return
            End If
            _PermissionDescription = value
            OnPropertyChanged()
        End Set
    End Property

    Private _numberPadText As String
    Public Property NumberPadText As String
        Get
            Return _numberPadText
        End Get
        Set(ByVal value As String)
            ' Ordinal comparison treats Nothing and "" as different, so setting "" over Nothing
            ' still runs the mask rebuild and notifications.
            If String.Equals(_numberPadText, value, StringComparison.Ordinal) Then
                Return
            End If
            _numberPadText = value

            ' Rebuilds the masked copy with one "●" per character, so "4821" shows as "●●●●";
            ' Nothing or "" gives an empty mask because Len returns 0 for both.
            NumberPadTextStarred = ""
            If Len(_numberPadText) > 0 Then
                For i As Integer = 1 To _numberPadText.Length
                    NumberPadTextStarred &= "●"
                Next
            Else
                NumberPadTextStarred = ""
            End If

            ' Both names are raised explicitly because the masked text changes whenever the PIN
            ' does.
            OnPropertyChanged("NumberPadText")
            OnPropertyChanged("NumberPadTextStarred")
        End Set
    End Property

    Private _NumberPadTextStarred As String
    Public Property NumberPadTextStarred() As String
        Get
            Return _NumberPadTextStarred
        End Get
        Set(ByVal value As String)
            If String.Equals(_NumberPadTextStarred, value, StringComparison.Ordinal) Then
                Return
            End If
            _NumberPadTextStarred = value
            OnPropertyChanged()
        End Set
    End Property

    Private _NumberPadLoginErrorText As String
    Public Property NumberPadLoginErrorText() As String
        Get
            Return _NumberPadLoginErrorText
        End Get
        Set(ByVal value As String)
            If String.Equals(_NumberPadLoginErrorText, value, StringComparison.Ordinal) Then
                Return
            End If
            _NumberPadLoginErrorText = value
            OnPropertyChanged()
        End Set
    End Property

    Private _NumberPadLoginButtonCommand As IAsyncRelayCommand
    Public Property NumberPadLoginButtonCommand() As IAsyncRelayCommand
        Get
            Return _NumberPadLoginButtonCommand
        End Get
        Set(ByVal value As IAsyncRelayCommand)
            If Object.Equals(_NumberPadLoginButtonCommand, value) Then
                Return
            End If
            _NumberPadLoginButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Result of the latest UserLogin call. ValidLoginCheckPermission and
    ''' SavePermissionOverridesLogEntry read the override user's id from it, so it must be set
    ''' before either runs.
    ''' </summary>
    Private _OverrideUserStatus As UserLoginStatus
    Public Property OverrideUserStatus() As UserLoginStatus
        Get
            Return Me._OverrideUserStatus
        End Get
        Set(ByVal value As UserLoginStatus)
            If Object.Equals(Me._OverrideUserStatus, value) Then Return
            Me._OverrideUserStatus = value
            Me.OnPropertyChanged
        End Set
    End Property

    Private _LoginMethodPathColumnSpan As Integer = 6
    Public Property LoginMethodPathColumnSpan() As Integer
        Get
            Return _LoginMethodPathColumnSpan
        End Get
        Set(ByVal value As integer)
            If _LoginMethodPathColumnSpan = value Then
                Return
            End If
            _LoginMethodPathColumnSpan = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' 1 is PIN, 2 card swipe, 3 username/password, 4 fingerprint and 5 iButton, matching the
    ''' select ids 201 to 205 handled in the login part.
    ''' </summary>
    Private _CurrentLoginMethod As Integer
    Public Property CurrentLoginMethod() As Integer
        Get
            Return _CurrentLoginMethod
        End Get
        Set(ByVal value As integer)
            If _CurrentLoginMethod = value Then
                Return
            End If
            _CurrentLoginMethod = value
            OnPropertyChanged()
        End Set
    End Property

    Private _UsernameText As String
    Public Property UsernameText() As String
        Get
            Return _UsernameText
        End Get
        Set(ByVal value As String)
            If String.Equals(_UsernameText, value, StringComparison.Ordinal) Then
                Return
            End If
            _UsernameText = value
            OnPropertyChanged()
        End Set
    End Property

    Private _PasswordText As String
    Public Property PasswordText() As String
        Get
            Return _PasswordText
        End Get
        Set(ByVal value As String)
            If String.Equals(_PasswordText, value, StringComparison.Ordinal) Then
                Return
            End If
            _PasswordText = value
            OnPropertyChanged()
        End Set
    End Property

    Private _PasswordTextStarred As String
    Public Property PasswordTextStarred() As String
        Get
            Return _PasswordTextStarred
        End Get
        Set(ByVal value As String)
            If String.Equals(_PasswordTextStarred, value, StringComparison.Ordinal) Then
                Return
            End If
            _PasswordTextStarred = value
            OnPropertyChanged()
        End Set
    End Property

    Private _HeaderText As String
    Public Property HeaderText As String
        Get
            Return _HeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_HeaderText, value, StringComparison.Ordinal) Then
                Return
            End If
            _HeaderText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Shared by every login method, not just the PIN pad: each attempt hides it first, and any
    ''' failure shows it together with NumberPadLoginErrorText.
    ''' </summary>
    Private _NumberPadLoginErrorVisible As Boolean
    Public Property NumberPadLoginErrorVisible() As Boolean
        Get
            Return _NumberPadLoginErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _NumberPadLoginErrorVisible = value Then
                Return
            End If
            _NumberPadLoginErrorVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' After a method is selected only one of the five panel flags below is True, since selection
    ''' hides all of them before showing one.
    ''' </summary>
    Private _NumberPadVisible As Boolean
    Public Property NumberPadVisible() As Boolean
        Get
            Return _NumberPadVisible
        End Get
        Set(ByVal value As Boolean)
            If _NumberPadVisible = value Then
                Return
            End If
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
            If _KeyboardVisible = value Then
                Return
            End If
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
            If _CardVisible = value Then
                Return
            End If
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
            If _FingerprintVisible = value Then
                Return
            End If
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
            If _iButtonVisible = value Then
                Return
            End If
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
            If _NumberPadButtonVisible = value Then
                Return
            End If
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
            If _KeyboardButtonVisible = value Then
                Return
            End If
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
            If _CardButtonVisible = value Then
                Return
            End If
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
            If _FingerprintButtonVisible = value Then
                Return
            End If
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
            If _iButtonButtonVisible = value Then
                Return
            End If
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
            If _LoginButtonsVisible = value Then
                Return
            End If
            _LoginButtonsVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Public Sub New()
        Try
            ' Command parameters arrive as objects: the main button converts its parameter with
            ' CStr and the number pad with CInt, so a view parameter of "203" reaches
            ' NumberPadLoginButtonClicked as 203.
            MainButtonCommand = New AsyncRelayCommand(Of Object)(Function(x, token) MainButtonClicked(CStr(x)))
            NumberPadLoginButtonCommand = New AsyncRelayCommand(Of Object)(Function(r, token) NumberPadLoginButtonClicked(CInt(r)))
            ' InitialSetup is started without being awaited, so the constructor can return before
            ' loginButtons is set; StartOver calls it again if loginButtons is still Nothing.
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick removes one second. Starting from 25, the close message goes out on the 25th tick,
    ''' and every later tick sends it again while the count stays at or below zero.
    ''' </summary>
    Private Sub closeWindowTimer_Tick(sender As Object, e As EventArgs)
        Try
            SecondsToClose -= 1
            If SecondsToClose <= 0 Then
                WeakReferenceMessenger.Default.Send(New PermissionsOverrideCloseWindowMessage())
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value of the public instance property with exactly this name, or Nothing when
    ''' there is no such property or it cannot be read.
    ''' </summary>
    Private Function GetPropertyByName(ByVal obj As Object, ByVal propertyName As String) As Object
        Dim propInfo As PropertyInfo = obj.GetType().GetProperty(propertyName)
        If propInfo IsNot Nothing AndAlso propInfo.CanRead Then
            Return propInfo.GetValue(obj)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks through the Permission's public properties for one whose name equals permissionName
    ''' and converts its value with CBool. No match gives False, and a value CBool cannot convert
    ''' throws, is logged and also gives False, so an unknown permission name denies.
    ''' </summary>
    Private Function PermissionValueFromName(permission As Permission, permissionName As String) As Boolean
        Try
            For Each prop As PropertyInfo In permission.GetType().GetProperties()
                If prop.Name = permissionName Then
                    Return CBool(prop.GetValue(permission))
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Username is checked before password, so with both empty only the username message shows; in
    ''' VB a Nothing string equals "", so Nothing counts as empty.
    ''' </summary>
    Private Async Function KeyboardLogin() As Task
        Try
            NumberPadLoginErrorVisible = False

            If UsernameText = "" Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_ENTERAUSERNAME
            ElseIf PasswordText = "" Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_ENTERAPASSWORD
            Else
                OverrideUserStatus = Await HttpClient.UserLogin(LoginMethod.Keyboard, 0, UsernameText, PasswordText, 0, "", "", False)

                Select Case OverrideUserStatus.UserStatus
                    Case UserStatus.Username
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_INVALID & " " & TT_USERNAME
                    ' A wrong password clears only the password, here and in the view through
                    ' SetLoginPasswordMessage, keeping the username so the user retypes just the
                    ' password.
                    Case UserStatus.Password
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_INVALID & " " & TT_PASSWORD
                        PasswordText = ""

                        WeakReferenceMessenger.Default.Send(New SetLoginPasswordMessage With {.Password = ""})
                    Case UserStatus.Disabled
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_USER & " " & TT_DISABLED
                    Case UserStatus.Valid
                        Await ValidLoginCheckPermission()

                        ' Both fields are cleared only after the permission check has finished,
                        ' whichever way it went.
                        UsernameText = ""
                        PasswordText = ""
                End Select
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads the login buttons from the server and sets the default header.
    ''' </summary>
    Public Async Function InitialSetup() As Task
        Try
            loginButtons = Await HttpClient.GetLoginButtons
            HeaderText = "PIN LOGIN"
            Await SetLoginButtons()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Prepares the dialog for one permission request and must run before a login, as it sets the
    ''' permissionName that the check and the log entry read.
    ''' </summary>
    Public Async Function StartOver(permission As String) As Task
        Try
            If loginButtons Is Nothing Then
                Await InitialSetup()
            End If

            ' The countdown restarts at 25 whether or not a debugger is attached, and the override
            ' flag is reset so a grant from an earlier request does not carry over.
            SecondsToClose = If(Debugger.IsAttached, 25, 25)
            Dataservice.PermissionOverrideValue = False
            ' Builds the display text before SplitString: "Slip" and then "Ticket" become "Order"
            ' and "Allow" is removed, case-sensitively, so "AllowReprintTicket" becomes
            ' "ReprintOrder".
            PermissionDescription = SplitString(permission.Replace("Slip", "Order").Replace("Ticket", "Order").Replace("Allow", ""))

            permissionName = permission

            ' Called last, so the chosen method's panel shows with cleared fields for the new
            ' request.
            Await SetDefaultLoginMethod()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function MainButtonClicked(id As String) As Task
        Try
            ' The id is lowered first, so "Cancel" and "CANCEL" both match. Any other id does
            ' nothing, and a Nothing id throws and is logged.
            Select Case id.ToLower
                Case "cancel"
                    WeakReferenceMessenger.Default.Send(New PermissionsOverrideCloseWindowMessage())
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Grants the override when any Permission record mapped to the override user has a True
    ''' Boolean property named permissionName.
    ''' </summary>
    Private Async Function ValidLoginCheckPermission() As Task
        Try
            Dim userPermissionMappings As List(Of PermissionMapping)
            Dim userHasPermission As Boolean = False
            Dim user As User = Await Dataservice.HttpClient.UserById(OverrideUserStatus.UserId)
            ' A mapping without a UserId is skipped, as it belongs to no user.
            userPermissionMappings = (From x As PermissionMapping In Dataservice.PermissionMapListAll Where x.UserId.HasValue AndAlso x.UserId.Value = OverrideUserStatus.UserId).ToList


            If userPermissionMappings IsNot Nothing AndAlso userPermissionMappings.Count > 0 Then
                ' Keeps every Permission whose PermissionId appears in the user's mappings; for
                ' example, mappings to ids 3 and 7 select those two records, and the loop below
                ' stops at the first that grants.
                Dim userPermissions As List(Of Permission) = (From p As Permission In Dataservice.PermissionsListAll Where userPermissionMappings.Select(Function(t) t.PermissionId).Contains(p.PermissionId)).ToList

                If userPermissions IsNot Nothing AndAlso userPermissions.Count > 0 Then
                    For Each p In userPermissions
                        If PermissionValueFromName(p, permissionName) Then
                            userHasPermission = True
                            Exit For
                        End If
                    Next
                End If
            End If

            ' On grant the shared override flag is set before the close message goes out; on
            ' denial the dialog stays open with the error shown for another try.
            If userHasPermission Then
                Dataservice.PermissionOverrideValue = True
                WeakReferenceMessenger.Default.Send(New PermissionsOverrideCloseWindowMessage())
            Else
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_PERMISSIONDENIED
            End If

            ' The attempt is logged for both outcomes, after the dialog state has already been
            ' updated.
            Await SavePermissionOverridesLogEntry(userHasPermission)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Records the current user's id alongside the id of the user who logged in on this dialog,
    ''' with local time and the station id. Each entry gets a new RowGuid and starts with IsSynced
    ''' and Archived False.
    ''' </summary>
    Public Async Function SavePermissionOverridesLogEntry(isGranted As Boolean) As Task
        Try
            Dim poLog As New PermissionOverridesLogInfo

            poLog.PermissionName = permissionName
            poLog.UserId = CurrentUser.UserId
            ' If OverrideUserStatus is Nothing, this access throws and the error is logged, and no
            ' entry is saved.
            poLog.OverrideUserId = OverrideUserStatus.UserId
            poLog.TimeStamp = DateTime.Now
            poLog.PosStationId = MiscUtilities.GetPosStationId()
            poLog.IsGranted = isGranted
            poLog.Archived = False
            poLog.IsSynced = False
            poLog.RowGuid = Guid.NewGuid

            Dim result As Boolean = Await HttpClient.SavePermissionOverridesLogEntry(poLog)
            ' A failed save is only logged; it does not undo a grant already applied.
            If Not result Then
                ErrorLog.WriteErrorLog(New Exception("Permission override log entry was not saved."))
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
