' Fetches permission lists, permission mappings, user records and a login-number check from the
' users endpoints. Each method follows the same path: send a GET, throw on a non-success status,
' then stream the JSON body through the shared serializer into the target type. Each catch block
' logs the exception and returns a fallback value chosen for that method: an empty list, Nothing,
' or True.
Imports System.Threading.Tasks
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function Permissions() As Task(Of IEnumerable(Of Permission))
        Try
            ' The route after users/ comes from GetAsyncMethodName rather than a literal, so the
            ' request path depends on what that helper returns.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "users/" + GetAsyncMethodName())
            response.EnsureSuccessStatusCode()
            ' Reading from the stream avoids holding the whole body in one string. The nested
            ' Using blocks dispose the reader, the stream reader and the stream even when
            ' Deserialize throws.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of Permission))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing lets callers enumerate the result without a null
            ' check.
            Return New List(Of Permission)
        End Try
    End Function

    Public Async Function PermissionsMap() As Task(Of IEnumerable(Of PermissionMapping))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "users/" + GetAsyncMethodName())
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of PermissionMapping))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PermissionMapping)
        End Try
    End Function

    Public Async Function UserById(ByVal userId As Integer) As Task(Of User)
        Try
            ' The integer is concatenated directly, so userId 42 sends the request to
            ' users/userbyid?userid=42.
            Dim queryString As String = "userid=" & userId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "users/userbyid?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of User)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the list methods, a failure here yields Nothing, so callers must check the
            ' result before using it.
            Return Nothing
        End Try
    End Function

    Public Async Function LoginIdInUse(ByVal userId As Integer, ByVal loginId As Integer) As Task(Of Boolean)
        Try
            Dim queryString As String = "userId=" & userId
            queryString &= "&loginId=" & loginId
            ' For userId 7 and loginId 3 the query is ?userId=7&loginId=3, appended after the
            ' route from GetAsyncMethodName.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "users/" + GetAsyncMethodName() & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure, including a server error, reports the login number as in use.
            Return True
        End Try
    End Function

End Class
