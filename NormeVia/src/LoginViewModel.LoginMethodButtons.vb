' Maps login-screen button IDs to actions. Digits 0 to 9 build the PIN, 99 clears it, 100 and 501
' submit the PIN or keyboard login, 201 to 205 switch the visible login panel and
' CurrentLoginMethod, and 301 and 302 open the on-screen keyboard. SelectDefaultLoginMethod routes
' its choice through the same handler, so the panel, header and method stay in step.
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Partial Public Class LoginViewModel
    Public Async Function SelectDefaultLoginMethod() As Task
        Try

            'On a tablet
            If StartupParameters.IsTabletPos = True Then
                CurrentLoginMethod = 1
                Await NumberPadLoginButtonClicked(201)
                Return

            End If

            'Check the Default Login Method in the registry
            Dim buttonId = SettingsHelpers.RegistryHelpers.RegRead("UserInterface", "DefaultLoginType")
            ' The registry value picks panel "20" plus the value. So "3" opens 203, the username
            ' and password keyboard, and "5" opens the iButton panel; a missing or other value
            ' falls back to PIN (201).
            Select Case buttonId
                Case "2", "3", "4", "5" 'Card, Fingerprint, Ibutton, Password
                    CurrentLoginMethod = buttonId
                    Await NumberPadLoginButtonClicked("20" + buttonId.ToString)

                Case Else
                    CurrentLoginMethod = 1
                    Await NumberPadLoginButtonClicked(201)
            End Select

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try
    End Function


    Public Async Function NumberPadLoginButtonClicked(buttonId As Integer) As Task
        Try
            ' Any earlier error message is hidden on every button press.
            NumberPadLoginErrorVisible = False

            Select Case buttonId
                Case 0 To 9
                    'Is this digit allowed
                    If Len(NumberPadText) < 7 Then
                        ' The digit is appended through the main-thread queue, so NumberPadText
                        ' and its starred mask change on the UI thread after this call returns.
                        Xamarin.Essentials.MainThread.BeginInvokeOnMainThread(Sub() NumberPadText += buttonId.ToString)
                    End If

                Case 99 'Delete
                    NumberPadText = ""

                Case 100
                    Await NumberPadLogin()

                ' Each case from 201 to 205 first clears input and hides all panels, so only the
                ' chosen panel ends up visible. Its number minus 200 becomes CurrentLoginMethod;
                ' for example, 203 sets 3.
                Case 201
                    ClearFields()
                    CurrentLoginMethod = 1
                    HideAllLoginMethods()
                    HeaderText = If(Len(TT_PINLOGIN) = 0, "PIN LOGIN", TT_PINLOGIN)
                    NumberPadVisible = True

                Case 203
                    ClearFields()
                    CurrentLoginMethod = 3
                    HideAllLoginMethods()
                    HeaderText = TT_USERNAME + " " + TT_LOGIN
                    KeyboardVisible = True

                Case 202
                    ClearFields()
                    CurrentLoginMethod = 2
                    HideAllLoginMethods()
                    HeaderText = TT_CARDSWIPE + " " + TT_LOGIN
                    CardVisible = True

                Case 204
                    ClearFields()
                    CurrentLoginMethod = 4
                    HideAllLoginMethods()
                    HeaderText = TT_FINGERPRINT + " " + TT_LOGIN
                    FingerprintVisible = True

                Case 205
                    ClearFields()
                    CurrentLoginMethod = 5
                    HideAllLoginMethods()
                    HeaderText = "iBUTTON " + TT_LOGIN
                    iButtonVisible = True

                Case 301
                    ShowKeyboard(eOnScreenKeyboardType.OSKB_USERNAME, "ENTER YOUR USER NAME", 20, "", "", 0, False)

                Case 302
                    ShowKeyboard(eOnScreenKeyboardType.OSKB_PASSWORD, "ENTER YOUR PASSWORD", 20, "", "", 0, False)

                Case 501
                    Await KeyboardLogin()

                Case 502

            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try
    End Function
End Class
