' Triggers a menu upload through the web API with a GET and returns the JSON string from the
' reply, or Nothing after logging any error.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository


    Public Async Function UberEatsUploadMenu() As Task(Of String)
        Try
            ' The last path segment comes from GetAsyncMethodName rather than from a fixed
            ' literal.
            Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}ubereats/{GetAsyncMethodName()}")
            responseMessage.EnsureSuccessStatusCode
            Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing marks a failure, so a caller must check for it before using the text.
            Return Nothing
        End Try
    End Function


End Class
