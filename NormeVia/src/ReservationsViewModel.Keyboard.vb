' Routes taps on the editor's fields to an input surface. Text fields open the on-screen keyboard
' preloaded with the selected reservation's current value, while phone and pager open the shared
' number pad. The number pad records its target in _numberPadType, so
' GuestCountChangeNumberPadButtonClicked knows which property to write when the entry is
' committed.
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class ReservationsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Keyboard"
    Private Sub KeyboardClicked(id As String)
        Try
            ' Matching is case-insensitive; an id with no case does nothing, and a null id throws
            ' here and is only logged.
            Select Case id.ToLower
                Case "firstname"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.FirstName, "ENTER THE FIRST NAME", 50, "", SelectedReservation.FirstName, 0, False)
                Case "lastname"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.LastName, "ENTER THE LAST NAME", 50, "", SelectedReservation.LastName, 0, False)
                Case "phone"
                    ' The pad starts empty rather than with the current phone number, so
                    ' committing replaces the whole value.
                    NumberPadText = ""
                    _numberPadType = NumberPadType.Phone
                    NumberPadHeader = TT_ENTERTHEPHONENUMBER
                    NumberPadVisible = True
                Case "email"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.Email, "ENTER THE EMAIL", 50, "", SelectedReservation.Email, 0, False)
                Case "occasion"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.Occasion, "ENTER THE OCCASION", 50, "", SelectedReservation.Occasion, 0, False)
                Case "preferredsection"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.PreferredSection, "ENTER THE PREFERRED SECTION", 50, "", SelectedReservation.Section, 0, False)
                Case "notes"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.Notes, "ENTER THE NOTES", 50, "", SelectedReservation.Notes, 0, False)
                Case "pager"
                    NumberPadText = ""
                    _numberPadType = NumberPadType.Pager
                    NumberPadHeader = TT_ENTERTHEPAGERID
                    NumberPadVisible = True
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
#End Region

End Class
