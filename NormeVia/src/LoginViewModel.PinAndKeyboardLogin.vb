' Runs the PIN and username/password logins and shows fingerprint errors, all reporting failures
' through the shared NumberPadLoginErrorText and NumberPadLoginErrorVisible pair. Each login posts
' its input with HttpClient.UserLogin, stores the result in CurrentUserStatus and branches on its
' UserStatus code. Code 0 completes the login through UserLogin and then broadcasts a
' StandardMessages.UserLogin message carrying the user's id.
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports SettingsHelpers

Partial Public Class LoginViewModel

    Public Async Function ShowFingerprintError(errorText As String) As Task
        Try
            ' Switching to the fingerprint panel (204) clears fields and hides the error, so the
            ' error text is set after the switch to stay visible.
            If FingerprintVisible = False Then
                Await NumberPadLoginButtonClicked(204)

            End If

            NumberPadLoginErrorText = errorText
            NumberPadLoginErrorVisible = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function NumberPadLogin() As Task
        ' Input must be non-empty and numeric, for example "0042"; anything else shows invalid
        ' login ID without calling the server. The PIN is cleared on every path that does not
        ' throw.
        Try
            'Is this a valid input
            If NumberPadText IsNot Nothing AndAlso IsNumeric(NumberPadText) Then
                'Check if login id exists
                '2. LoginId Not found 
                CurrentUserStatus = Await HttpClient.UserLogin(LoginMethod.NumberPad, NumberPadText, "", "", 0, "", "", False)
                ' A missing result counts as code 2, login ID not found; codes other than 0, 1 and
                ' 2 show no message.
                Select Case If(CurrentUserStatus?.UserStatus, 2)
                    Case 2
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_INVALID + " " + TT_LOGINID

                    Case 1 'User account disabled
                        NumberPadLoginErrorVisible = True
                        NumberPadLoginErrorText = TT_USER + " " + TT_DISABLED

                    Case 0 ' User account active
                        'Create new profile
                        Await UserLogin()
                        ' UserLogin sets CurrentUserStatus to Nothing if it fails, so the message
                        ' goes out only for a login that reached the main window.
                        If CurrentUserStatus IsNot Nothing Then WeakReferenceMessenger.Default.Send(New StandardMessages.UserLogin With {.UserId = CurrentUserStatus.UserId})

                End Select

            Else 'Is not a numeric value
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_INVALID + " " + TT_LOGINID
            End If


            'Clear variables
            NumberPadText = ""


        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try
    End Function

    Private Async Function KeyboardLogin() As Task
        Try
            NumberPadLoginErrorVisible = False

            ' Comparing with "" in Visual Basic also matches Nothing, so an unset field counts as
            ' empty; the username is checked before the password.
            If UsernameText = "" Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_ENTERAUSERNAME
                Return
            End If

            If PasswordText = "" Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_ENTERAPASSWORD
                Return
            End If

            CurrentUserStatus = Await HttpClient.UserLogin(LoginMethod.Keyboard, 0, UsernameText, PasswordText, 0, "", "", False)
            ' A missing result counts as code 3, username not found.
            Select Case If(CurrentUserStatus?.UserStatus, 3)
                Case 3
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID + " " + TT_USERNAME

                Case 4
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID + " " + TT_PASSWORD
                    PasswordText = ""
                    ' Alongside PasswordText, an empty SetLoginPasswordMessage is sent, the same
                    ' pair ClearFields uses when resetting input.
                    WeakReferenceMessenger.Default.Send(New SetLoginPasswordMessage With {.Password = ""})

                Case 1
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_USER + " " + TT_DISABLED

                Case 0
                    Await UserLogin()
                    If CurrentUserStatus IsNot Nothing Then WeakReferenceMessenger.Default.Send(New StandardMessages.UserLogin With {.UserId = CurrentUserStatus.UserId})
                    ' Both fields are cleared only after a successful login; codes 3 and 1 keep
                    ' what was typed.
                    UsernameText = ""
                    PasswordText = ""

            End Select

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
