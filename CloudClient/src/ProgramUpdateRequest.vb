''' <summary>
''' Describes an installation when asking whether a program update exists.
''' </summary>
Public Class ProgramUpdateRequest
    Public Property IsDemo() As Boolean
    Public Property SerialNumber() As String
    Public Property CurrentVersion() As String
    Public Property BusinessName() As String
    Public Property StationId() As Integer
End Class
