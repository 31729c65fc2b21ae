' Completes logins from hardware readers and finishes any accepted login. DeviceLogin sends the
' reader's data to HttpClient.UserLogin and maps the returned UserStatus to an error message or,
' on 0, calls UserLogin. UserLogin loads the full user record, hands it to the main window and
' refreshes the transaction buttons.
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Partial Public Class LoginViewModel

    Public Async Function DeviceLogin(ByVal loginMethod As LoginMethod, Optional userId As Integer = 0, Optional cardSwipe As String = "", Optional iButtonSn As String = "") As Task
        Try
            ' Fingerprint sends the matched userId, card swipe sends the swipe text, and iButton
            ' sends both userId and serial number. Other methods send no request, leaving
            ' CurrentUserStatus as it was.
            Select Case loginMethod
                Case LoginMethod.Fingerprint
                    CurrentUserStatus = Await Me.HttpClient.UserLogin(loginMethod, 0, "", "", userId, "", "", False)

                Case LoginMethod.CardSwipe
                    CurrentUserStatus = Await Me.HttpClient.UserLogin(loginMethod, 0, "", "", 0, cardSwipe, "", False)

                Case LoginMethod.iButton
                    CurrentUserStatus = Await Me.HttpClient.UserLogin(loginMethod, 0, "", "", userId, "", iButtonSn, False)

            End Select


            If CurrentUserStatus Is Nothing Then
                NumberPadLoginErrorVisible = True
                NumberPadLoginErrorText = TT_INVALID + " " + TT_USER
                Return
            End If


            'Check user status
            '----------------
            '0. Active
            '1. Disabled
            '2. LoginId Not found
            '3. Username Not found
            '4. Invalid Password 
            Select Case CurrentUserStatus.UserStatus
                ' Codes 6 and 7 reject the card and the iButton; codes 3, 4, 5 and any others show
                ' nothing.
                Case 2
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID + " " + TT_USER

                Case 1
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_USER + " " + TT_DISABLED

                Case 7
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID + " " + "iBUTTON"

                Case 6
                    NumberPadLoginErrorVisible = True
                    NumberPadLoginErrorText = TT_INVALID + " " + TT_CARDSWIPE

                Case 0
                    'Create new profile
                    Await UserLogin()

            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function UserLogin() As Task
        Try

            ' Needs CurrentUserStatus to be set; a Nothing status throws here and is logged like
            ' any other failure.
            Dim loggedInUser = Await Me.Dataservice.HttpClient.UserById(CurrentUserStatus.UserId)
            Await ServiceReferences.MainWindowRef.UserLoggedIn(loggedInUser)

            ' Runs only after the main window has accepted the user.
            ServiceReferences.TransactionButtonsRef.SetButtonTextAndVisibility()

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A login that did not reach the main window leaves no login result behind.
            CurrentUserStatus = Nothing
        End Try
    End Function
End Class
