' Groups the details of a debug log submission (log type, reply-to email address, business name
' and JSON text) into one argument for SendLogToSupport.Send.
Imports Newtonsoft.Json
Imports SettingsHelpers
Public Class DebugLogSubmissionInfo
    Public Property LogType As SendLogType
    Public Property EmailReplyToAddress As String
    Public Property BusinessName As String
    Public Property Json As String
End Class

Public Class SendLogToSupport

    Public Shared Async Function Send(logInfo As DebugLogSubmissionInfo) As Task

    End Function

End Class
