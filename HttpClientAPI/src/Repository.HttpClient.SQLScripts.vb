' Client calls for SQL scripts: one fetches the full list, and the other posts a single script to
' add or update it. Both build the URL as BaseAddress plus "sqlscripts/" plus the segment from
' GetAsyncMethodName(). Both read the JSON reply from the response stream with the shared
' serializer. Errors never reach the caller; they are logged and a neutral value is returned
' instead.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetSqlScripts() As Task(Of IEnumerable(Of SqlScript))

        Dim serverResponse As IEnumerable(Of SqlScript)
        Try

            Dim response = Await HttpClient.GetAsync(BaseAddress + "sqlscripts/" + GetAsyncMethodName())

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        serverResponse = serializer.Deserialize(Of IEnumerable(Of SqlScript))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Returns an empty list rather than Nothing, so callers can enumerate the result
            ' without a null check.
            ErrorLog.WriteErrorLog(ex)
            serverResponse = New List(Of SqlScript)
        End Try

        Return serverResponse
    End Function

    Public Async Function AddUpdateSqlScript(sqlScript As SqlScript) As Task(Of Integer)

        Dim serverResponse As Integer

        Try
            Dim json = JsonConvert.SerializeObject(sqlScript)

            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "sqlscripts/" + GetAsyncMethodName(), content)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        serverResponse = serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Zero also stands for failure, so a caller cannot tell a failed call from a server
            ' reply of 0.
            ErrorLog.WriteErrorLog(ex)
            serverResponse = 0
        End Try

        Return serverResponse
    End Function


End Class
