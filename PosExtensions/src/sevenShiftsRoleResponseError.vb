''' <summary>
''' Models an error reply with a title, type, numeric status and detail text.
''' </summary>
Public Class SevenShiftsRoleResponseError
    Public Class Rootobject
        Public Property title As String
        Public Property type As String
        Public Property status As Integer
        Public Property detail As String
    End Class

End Class
