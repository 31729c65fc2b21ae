' Requests an access token for given client credentials from the HTTP API and returns it as a
' string. Failures come back as text rather than as an exception.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Partial Public Class Repository

#Region "UberEats"
    Public Async Function UberEatsAccessTokenFromClientCredentials(clientId As String, clientSecret As String) As Task(Of String)
        Try
            Dim query = "clientId=" & clientId
            query &= "&clientSecret=" & clientSecret
            ' The path segment after "ubereats/" comes from GetAsyncMethodName instead of a
            ' literal, unlike the other endpoints.
            Dim response = Await Me.HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName() & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UberEatsAccessTokenFromClientCredentials")
            ' Callers must check for the "error - " prefix, because a failure still returns a
            ' non-empty string that could be taken for a token.
            Return "error - " & ex.Message
        End Try
    End Function
#End Region

End Class
