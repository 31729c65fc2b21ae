' Pairs a success flag with a punch id string and error text.
Namespace SevenShifts.Models
Public Class SevenShiftsPosTimePunchResponse

    Public Property IsSuccessful As Boolean
    Public Property TimePunchId As String
    Public Property ErrorMessage As String

End Class
End Namespace
