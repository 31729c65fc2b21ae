' Sends SQL script requests to the web API under the sqlscripts route: each method serializes its
' argument to UTF-8 JSON, posts it, and reads the JSON reply through the class's shared
' serializer. The last route segment comes from GetAsyncMethodName. Both methods catch every
' exception, log it through ErrorLog and return a fixed fallback value.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "SqlScript"

#Region "Post"
    ''' <summary>
    ''' Returns the Boolean the server sends back. False also stands for any failure, such as a
    ''' non-success status or an unreadable body, so it cannot be told apart from a server reply of
    ''' false.
    ''' </summary>
    Public Async Function DeleteSqlScript(sqlScript As SqlScript) As Task(Of Boolean)
        Try
            Dim jsonObject As String = JsonConvert.SerializeObject(sqlScript)
            Dim stringContent As StringContent = New StringContent(jsonObject, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "sqlscripts/" & GetAsyncMethodName(), stringContent)
            response.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the JSON reader, the StreamReader and the response
            ' stream even when Return leaves from inside them.
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function SqlServerScriptExecute(sqlServerScriptExecuteDTO As SqlServerScriptExecuteDTO) As Task(Of String)
        Try
            Dim jsonObject As String = JsonConvert.SerializeObject(sqlServerScriptExecuteDTO)
            Dim stringContent As StringContent = New StringContent(jsonObject, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "sqlscripts/" & GetAsyncMethodName(), stringContent)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The literal "error" is returned on failure, so a script result with exactly that
            ' text looks the same to callers.
            Return "error"
        End Try
    End Function

#End Region


#End Region

End Class
