' Drives the login step of the permission override dialog: it switches between PIN pad, card
' swipe, username/password, fingerprint and iButton entry, collects PIN digits, and sends
' credentials to HttpClient.UserLogin. Button presses arrive at NumberPadLoginButtonClicked as
' numeric ids: 0 to 9 are digits, 99 clears, 100 submits the PIN, 201 to 205 pick a method, 301
' and 302 open the on-screen keyboard, and 501 submits username and password. Card, fingerprint
' and iButton reads come in through DeviceLogin instead. A Valid status hands off to
' ValidLoginCheckPermission, other statuses set and show NumberPadLoginErrorText, and each method
' catches and logs its own exceptions instead of throwing.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports System.Threading.Tasks
Imports PosExtensions
Imports Xamarin.Essentials

Partial Public Class PermissionOverrideViewModel

    Public Sub ClearFields()
        Try
            NumberPadText = ""
            UsernameText = ""
            PasswordText = ""

            ' The password is also cleared through SetLoginPasswordMessage, so any recipient
            ' holding its own copy of the password entry is emptied too.
            WeakReferenceMessenger.Default.Send(New SetLoginPasswordMessage With {.Password = ""})

            NumberPadLoginErrorVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub HideAllLoginMethods()
        Try
            NumberPadLoginErrorVisible = False

            NumberPadVisible = False
            KeyboardVisible = False
            CardVisible = False
            FingerprintVisible = False
            iButtonVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#Region "Default Login"
    ''' <summary>
    ''' Shows the first button in loginButtons that is not disabled, in list order. If all are
    ''' disabled nothing is shown, and if loginButtons is Nothing the loop throws and the error is
    ''' logged.
    ''' </summary>
    Private Async Function SetDefaultLoginMethod() As Task
        Try
            For Each button As uiLoginButton In loginButtons
                If Not button.Disable Then
                    ' Method-select ids are "20" followed by the method number, turned into an
                    ' Integer on the call: ButtonId 3 gives "203", which shows the keyboard panel,
                    ' while a ButtonId of 6 would give 206, which matches no case.
                    Await NumberPadLoginButtonClicked("20" & button.ButtonId.ToString())
                    CurrentLoginMethod = button.ButtonId
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function SelectDefaultLoginMethod() As Task
        Try
            ' Tablet stations always start on the PIN pad. Other stations read DefaultLoginType,
            ' and only "2" to "5" pick another method, so an empty, missing or unknown value such
            ' as "6" falls back to PIN, method 1.
            If StartupParameters.IsTabletPos

                CurrentLoginMethod = 1
                Await NumberPadLoginButtonClicked(201)

            Else
                Dim regval As String = RegistryHelpers.RegRead("UserInterface", "DefaultLoginType")
                Select Case regval
                    Case "2", "3", "4", "5"
                        CurrentLoginMethod = regval
                        Await NumberPadLoginButtonClicked("20" & regval.ToString())
                    Case Else
                        CurrentLoginMethod = 1
                        Await NumberPadLoginButtonClicked(201)
                End Select
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

    Private Async Function SetLoginButtons() As Task
        Try

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#Region "Command Functions"
    Public Async Function NumberPadLoginButtonClicked(buttonId As Integer) As Task
        Try
            NumberPadLoginErrorVisible = False

            Select Case buttonId
                Case 0 To 9
                    ' Caps the PIN at 7 digits, so the largest PIN is 9999999, which fits the
                    ' Integer that NumberPadLogin converts it to.
                    If Len(NumberPadText) < 7 Then
                        ' The append is posted to the main thread because NumberPadText raises
                        ' change notifications for the bound view.
                        MainThread.BeginInvokeOnMainThread(Sub() NumberPadText &= buttonId.ToString())
                    End If

                Case 99
                    NumberPadText = ""
                Case 100
                    Await NumberPadLogin()

                Case 201
                    ' Each select id from 201 to 205 clears the fields, sets CurrentLoginMethod,
                    ' hides every panel and then shows exactly one, so only one entry panel is
                    ' visible at a time.
                    ClearFields()
                    CurrentLoginMethod = 1
                    HideAllLoginMethods()
                    ' Falls back to the literal "PIN LOGIN" when TT_PINLOGIN is empty or Nothing,
                    ' as Len gives 0 for both.
                    HeaderText = If(Len(TT_PINLOGIN) = 0, "PIN LOGIN", TT_PINLOGIN)
                    NumberPadVisible = True

                Case 202
                    ClearFields()
                    CurrentLoginMethod = 2
                    HideAllLoginMethods()
                    HeaderText = TT_CARDSWIPE & " " & TT_LOGIN
                    CardVisible = True

                Case 203
                    ClearFields()
                    CurrentLoginMethod = 3
                    HideAllLoginMethods()
                    HeaderText = TT_USERNAME & " " & TT_LOGIN
                    KeyboardVisible = True

                Case 204
                    ClearFields()
                    CurrentLoginMethod = 4
                    HideAllLoginMethods()
                    HeaderText = TT_FINGERPRINT & " " & TT_LOGIN
                    FingerprintVisible = True

                Case 205
                    ClearFields()
                    CurrentLoginMethod = 5
                    HideAllLoginMethods()
                    HeaderText = "iBUTTON " & TT_LOGIN
                    iButtonVisible = True

                Case 301
                    ShowKeyboard(eOnScreenKeyboardType.AlphaNumeric, "ENTER YOUR USER NAME", 20, "", "", 0, False)

                Case 302
                    ShowKeyboard(eOnScreenKeyboardType.Password, "ENTER YOUR PASSWORD", 20, "", "", 0, False)

                Case 501
                    Await KeyboardLogin()

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only card, fingerprint and iDevice logins are sent from here; each passes just the argument
    ''' for its own method and blanks or zeroes the rest.
    ''' </summary>
    Public Async Function DeviceLogin(loginMethod As LoginMethod, Optional userId As Integer = 0, Optional cardSwipe As String = "", Optional iButtonSn As String = "") As Task
        Try
            Select Case loginMethod
                Case LoginMethod.Card
                    OverrideUserStatus = Await HttpClient.UserLogin(loginMethod, 0, "", "", 0, cardSwipe, "", False)
                Case LoginMethod.Fingerprint
                    OverrideUserStatus = Await HttpClient.UserLogin(loginMethod, 0, "", "", userId, "", "", False)
                Case LoginMethod.iDevice
                    OverrideUserStatus = Await HttpClient.UserLogin(loginMethod, 0, "", "", userId, "", iButtonSn, False)
            End Select

            If OverrideUserStatus Is Nothing Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_INVALID & " " & TT_USER

                Return
            End If

            ' Statuses not listed here leave the error hidden and do nothing further.
            Select Case OverrideUserStatus.UserStatus
                Case UserStatus.LoginId
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID & " " & TT_USER
                Case UserStatus.Disabled
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_USER & " " & TT_DISABLED
                Case UserStatus.iButton
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID & " " & "iBUTTON"
                Case UserStatus.Card
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID & " " & TT_CARDSWIPE
                Case UserStatus.Valid
                    Await ValidLoginCheckPermission()
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Submits the PIN: empty or non-numeric text gives an invalid login id error, as does a
    ''' Nothing result, while Valid goes on to the permission check.
    ''' </summary>
    Private Async Function NumberPadLogin() As Task
        Try
            If NumberPadText IsNot Nothing AndAlso IsNumeric(NumberPadText) Then
                OverrideUserStatus = Await HttpClient.UserLogin(LoginMethod.Number, CInt(NumberPadText), "", "", 0, "", "", False)

                If OverrideUserStatus Is Nothing Then
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID & " " & TT_LOGINID
                    NumberPadText = ""

                    Return
                End If

                Select Case OverrideUserStatus.UserStatus
                    Case UserStatus.LoginId
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_INVALID & " " & TT_LOGINID
                    Case UserStatus.Disabled
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_USER & " " & TT_DISABLED
                    Case UserStatus.Valid
                        Await ValidLoginCheckPermission()
                End Select
            Else
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_INVALID & " " & TT_LOGINID
            End If

            ' The PIN is cleared on every path that reaches here, whether the login failed or
            ' succeeded, so the next attempt starts empty.
            NumberPadText = ""
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
