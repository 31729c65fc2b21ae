''' <summary>
''' Pairs a room's identifier with its name, both as strings.
''' </summary>
Public Class RoomInfo

    Property RoomId As String
    Property RoomName As String

End Class
