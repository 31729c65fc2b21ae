' Prepares the login screen. It recolours the program-info button, loads the login buttons from
' the server into loginButtons, and resets the header, user status, shutdown flag and demo flag.
' It then picks the default login method from that list, before the button and interface steps
' run. Any exception stops the sequence and is logged.
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports SettingsHelpers
Imports Xamarin.Essentials

Partial Public Class LoginViewModel
    Public Async Function InitialSetup() As Task
        Try

            SetProgramInfoButtonColor(False)

            'Get login buttons
            loginButtons = Await Me.HttpClient.GetLoginButtons

            'Startup settings
            HeaderText = "PIN LOGIN"
            CurrentUserStatus = New UserLoginStatus
            ShutdownVisible = False
            DemoVersionVisible = False

            Await SetDefaultLoginMethod()

            Await SetLoginButtons()

            Await SetUserInterface()


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    'Default settings
    Public Async Function SetUserInterface() As Task
        Try

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Picks the first button, in server order, that is not disabled and opens its panel. For
    ''' example, ButtonId 4 gives "20" joined with "4" = "204", the fingerprint panel. If every
    ''' button is disabled, no panel is switched. If loginButtons is Nothing, the loop throws and
    ''' the error is logged.
    ''' </summary>
    Private Async Function SetDefaultLoginMethod() As Task
        'Search for the active Login Method
        Try
            For Each item In loginButtons
                If Not item.Disable Then
                    Await NumberPadLoginButtonClicked("20" + item.ButtonId.ToString)
                    CurrentLoginMethod = item.ButtonId
                    Exit For
                End If
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    'Set active login buttons
    Private Async Function SetLoginButtons() As Task
        Try


        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        Finally

        End Try

    End Function
End Class
