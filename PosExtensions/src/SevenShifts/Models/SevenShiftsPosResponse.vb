' Groups a Boolean success flag with six String fields; IsScheduled is a String, not a Boolean, so
' it holds text rather than True or False.
Namespace SevenShifts.Models
Public Class SevenShiftsPosResponse

    Public Property IsSuccessful As Boolean
    Public Property ReceiptId As String
    Public Property IsScheduled As String
    Public Property Id As String
    Public Property ErrorMessage As String
    Public Property Request As String
    Public Property Response As String

End Class
End Namespace
