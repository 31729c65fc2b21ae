Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Any failure, including a non-success status thrown by EnsureSuccessStatusCode, is logged and
    ''' yields Nothing, so callers must check for Nothing.
    ''' </summary>
    Public Async Function GetDebugLog() As Task(Of IEnumerable(Of DebugLogInfo))

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "debuglog/" & GetAsyncMethodName())

            ' Returns content of HTTP response as stream asynchronously.
            Using responseStream = Await response.EnsureSuccessStatusCode().Content.ReadAsStreamAsync()
                ' Create StreaReader from stream
                Using streamReader = New StreamReader(responseStream)
                    ' Create Json from reader
                    Using reader = New JsonTextReader(streamReader)
                        ' Deserialize Json to object
                        Return serializer.Deserialize(Of IEnumerable(Of DebugLogInfo))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the menu list calls, failure here returns Nothing rather than an empty
            ' collection.
            Return Nothing

        End Try
    End Function

End Class
