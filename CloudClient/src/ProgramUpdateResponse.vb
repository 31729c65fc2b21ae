''' <summary>
''' Result of an update check: serial validity, availability and new version.
''' </summary>
Public Class ProgramUpdateResponse
    Public Property SerialNumberIsValid() As Boolean
    Public Property UpdateAvailable() As Boolean
    Public Property NewVersion() As String
End Class
