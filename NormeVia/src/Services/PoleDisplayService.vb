' Lets callers write two lines of text to a pole display through a PoleDisplay object. The
' constructor creates the device, reads its settings once and blanks the screen. Each output call
' is skipped while the settings say the display is disabled. Every exception is written to the
' error log and not rethrown.
Imports SettingsHelpers
Imports PosExtensions

Namespace Services
Public Class PoleDisplayService
    ''' <summary>
    ''' Starts with a settings object, so one is still in place if the constructor fails before
    ''' loading them.
    ''' </summary>
    Private displaySettings As New PoleDisplaySettings()

    Public PoleDisplay As PoleDisplay

    Public Sub New()
        Try
            PoleDisplay = New PoleDisplay()
            ' Settings are read only here, so later changes are not seen by this instance.
            displaySettings = PoleDisplay.GetPoleDisplaySettings
            ResetPoleDisplay()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub PoleDisplayOutput(ByVal topLine As String, ByVal bottomLine As String, ByVal defaultText As Boolean)
        Try
            'If the display is disabled in manager just do nothing
            If displaySettings.DisplayEnabled = False Then Return
            PoleDisplay.PoleDisplayOutput(topLine, bottomLine, defaultText, displaySettings, False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub ResetPoleDisplay()
        Try
            ' Goes through PoleDisplayOutput, so the enabled check also applies to this reset.
            If Not displaySettings.DisplayInterface = "0" Then PoleDisplayOutput("", "", True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
End Class
End Namespace
