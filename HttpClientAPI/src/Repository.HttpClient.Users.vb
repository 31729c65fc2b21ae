' Fetches the user list from the users/users route and deserializes the JSON body with the shared
' serializer. Any failure, including a non-success status, is logged and swallowed.
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetUsers() As Task(Of IEnumerable(Of User))
        Try
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}users/users")
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(streamToReadFrom)
                    Using _jsonReader = New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of User))(_jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing, so callers can enumerate without a null check.
            Return New List(Of User)
        End Try
    End Function

End Class
