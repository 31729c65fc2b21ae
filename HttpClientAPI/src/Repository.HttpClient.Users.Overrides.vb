' Wraps web API calls as async methods on the partial Repository class: four on the users route
' and one on the utilities route. Each method builds its URL from BaseAddress, a route segment and
' the name returned by GetAsyncMethodName. It then sends either a GET with a query string or a
' POST with a JSON body, and requires a success status. The response is read as a stream through
' the shared serializer into the return type. Each method catches every exception and returns the
' type's default instead of throwing, so callers must treat Nothing, 0 or False as a possible
' failure.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function GetDeleteEmployeeInfo(userId As Integer) As Task(Of DeleteEmployeeInfo)
        Dim data As DeleteEmployeeInfo
        Try
            ' The Integer is converted by string concatenation, so userId 42 gives "userId=42".
            Dim queryString As String = "userId=" & userId
            ' The debug log writes the same URL that the next line requests, so the logged text
            ' matches the call exactly.
            ErrorLog.WriteDebugLog($"{BaseAddress}users/{GetAsyncMethodName("GetDeleteEmployeeInfo")}?{queryString}")
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("GetDeleteEmployeeInfo") & "?" & queryString)
                ' A non-success status throws here, which sends control to the Catch and avoids
                ' deserializing an error body as DeleteEmployeeInfo.
                response.EnsureSuccessStatusCode()
                ' The JSON is read straight from the response stream rather than first being
                ' loaded into a string.
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jr As New JsonTextReader(sr)
                            data = Me.serializer.Deserialize(Of DeleteEmployeeInfo)(jr)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetDeleteEmployeeInfo", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 767)
            ' DeleteEmployeeInfo is a reference type, so a failed call returns Nothing to the
            ' caller.
            data = Nothing
        End Try
        Return data
    End Function

    Public Async Function UpdatePermission(permission As Permission) As Task(Of Integer)
        Dim data As Integer
        Try
            ' The outgoing body is built with the static JsonConvert, not Me.serializer, so
            ' settings on that serializer affect only the response side.
            Dim requestString = JsonConvert.SerializeObject(permission)
            ' This content is sent with the Content-Type application/json and a UTF-8 charset.
            Dim StringContent As New StringContent(requestString, System.Text.Encoding.UTF8, "application/json")
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "users/" & GetAsyncMethodName("UpdatePermission"), StringContent)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jr As New JsonTextReader(sr)
                            data = Me.serializer.Deserialize(Of Integer)(jr)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdatePermission", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 787)
            ' Assigning Nothing to an Integer stores 0, so a failure returns the same value as a
            ' server reply of 0.
            data = Nothing
        End Try
        Return data
    End Function

    Public Async Function SavePermissionOverridesLogEntry(permissionOverrideLogInfo As PermissionOverridesLogInfo) As Task(Of Boolean)
        Dim data As Boolean
        Try
            Dim requestString = JsonConvert.SerializeObject(permissionOverrideLogInfo)
            Dim StringContent As New StringContent(requestString, System.Text.Encoding.UTF8, "application/json")
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "users/" & GetAsyncMethodName("SavePermissionOverridesLogEntry"), StringContent)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jr As New JsonTextReader(sr)
                            data = Me.serializer.Deserialize(Of Boolean)(jr)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SavePermissionOverridesLogEntry", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 807)
            ' Nothing becomes False for a Boolean, so a failed call looks the same as the server
            ' answering false.
            data = Nothing
        End Try
        Return data
    End Function

    Public Async Function GetPermissionsOverrideLog(startDate As String, endDate As String) As Task(Of IEnumerable(Of PermissionOverridesLogInfo))
        Dim data As IEnumerable(Of PermissionOverridesLogInfo)
        Try
            Dim queryString = "startDate=" & startDate
            ' The dates pass through as the caller supplies them, without parsing or checking; for
            ' example, "a" and "b" give "startDate=a&endDate=b".
            queryString = queryString & "&endDate=" & endDate
            ErrorLog.WriteDebugLog($"{BaseAddress}users/{GetAsyncMethodName("GetPermissionsOverrideLog")}?{queryString}")
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("GetPermissionsOverrideLog") & "?" & queryString)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jr As New JsonTextReader(sr)
                            ' The response is expected to be a JSON array of log entries.
                            data = Me.serializer.Deserialize(Of IEnumerable(Of PermissionOverridesLogInfo))(jr)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetPermissionsOverrideLog", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 828)
            data = Nothing
        End Try
        Return data
    End Function

    Public Async Function HeartBeat() As Task(Of Boolean)
        Dim data As Boolean
        Try
            ' Unlike the users calls, this one targets the utilities route, sends no query string
            ' and writes no debug log.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("HeartBeat"))
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jr As New JsonTextReader(sr)
                            data = Me.serializer.Deserialize(Of Boolean)(jr)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any exception, including a timeout or a non-success status, yields False without an
            ' error log, so the method serves only as a reachability check.
            data = False
        End Try
        Return data
    End Function

End Class
