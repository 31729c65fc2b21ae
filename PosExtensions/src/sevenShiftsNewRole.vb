''' <summary>
''' Holds the fields sent to create a role, with no id, company or timestamps.
''' </summary>
Public Class SevenShiftsNewRole
    Public Class Rootobject
        Public Property location_id As Integer
        Public Property department_id As Integer
        Public Property color As String
        Public Property name As String

        Public Property sort As Integer
    End Class

End Class
