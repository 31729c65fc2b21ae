' Posts a debug-log record as UTF-8 JSON to the debuglog endpoint and reads back an integer from
' the JSON response. It uses the class-level HttpClient, BaseAddress and serializer, and logs any
' failure instead of throwing.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers.ErrorLog


Partial Public Class Repository


    Public Async Function SaveDebugLog(ByVal debugLogInfo As DebugLogInfo) As Task(Of Integer)
        Try
            Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(debugLogInfo)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "debuglog/" & GetAsyncMethodName("SaveDebugLog"), stringContent)
            ' A non-success status throws here, so the catch logs it instead of parsing an error
            ' body.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New IO.StreamReader(stream)
                    Using jsonreader As New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveDebugLog")
            ' Nothing converts to 0 for an Integer, so callers receive 0 on any failure.
            Return Nothing
        End Try
    End Function


End Class
