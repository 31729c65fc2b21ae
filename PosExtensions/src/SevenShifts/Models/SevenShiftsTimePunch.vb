' Rootobject holds integer ids, a clocked_in string, tips and a list of Break entries.
Namespace SevenShifts.Models
Public Class SevenShiftsTimePunch

    Public Class Rootobject
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property user_id As Integer
        Public Property role_id As Integer
        Public Property clocked_in As String
        Public Property tips As Integer
        ''' <summary>
        ''' Starts empty, so breaks can be added without a null check.
        ''' </summary>
        Public Property breaks As List(Of Break) = New List(Of Break)
    End Class

    Public Class Break
        Public Property paid As Boolean
        Public Property _in As String
        Public Property out As String
        Public Property custom_break_id As Integer
    End Class

End Class
End Namespace
