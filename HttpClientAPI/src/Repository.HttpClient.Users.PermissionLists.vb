' Adds to Repository the client calls for permission lists, permission mappings, a card
' transaction log and user updates. Each call joins the shared baseAddress with a route and sends
' it through the shared HttpClient. It then requires a success status and deserializes the JSON
' body straight from the response stream with the shared serializer. Any exception, including a
' non-success status, is written to ErrorLog and replaced by an empty list or 0. Callers therefore
' never see an exception and cannot tell a failure from an empty result.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function GetPermissionsList() As Task(Of IEnumerable(Of Permission))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "users/Permissions")
            ' A non-success status throws here, and the Catch turns that into an empty list.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    ' A JsonTextReader parses the stream as it arrives instead of first reading
                    ' the whole body into a string. The Return inside the Using blocks still
                    ' disposes all three readers.
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of Permission))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Logging happens before the fallback value is returned, so the log is the only trace
            ' of the failure.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Permission)
        End Try


    End Function

    Public Async Function GetPermissionsMap() As Task(Of IEnumerable(Of PermissionMapping))
        Try
            Dim response = Await HttpClient.GetAsync(baseAddress & "users/PermissionsMap")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of PermissionMapping))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PermissionMapping)
        End Try

    End Function

    Public Async Function GetDatacapTransactionLog(ByVal startDate As Date, ByVal endDate As Date) As Task(Of IEnumerable(Of DatacapTransactionLogInfo))
        Try
            ' The dates become text through VB's implicit Date-to-String conversion, so the query
            ' values follow that conversion's format.
            Dim q As String = "startDate=" & startDate
            q += "&endDate=" & endDate


            Dim response = Await HttpClient.GetAsync(baseAddress & "creditcards/GetDatacapTransactionLog?" & q)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of DatacapTransactionLogInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of DatacapTransactionLogInfo)
        End Try

    End Function

    Public Async Function PermissionMapListAll(Optional ByVal userId As Integer = 0) As Task(Of IEnumerable(Of PermissionMapping))

        Try

            ' The default 0 is still sent as userId=0 rather than being left out of the query.
            Dim q As String = "userId=" & userId


            ' The route segment after "users/" comes from GetAsyncMethodName rather than a
            ' literal.
            Dim response = Await HttpClient.GetAsync(baseAddress & "users/" & GetAsyncMethodName() & "?" & q)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of PermissionMapping))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PermissionMapping)
        End Try

    End Function

    Public Async Function UpdateUser(ByVal user As User) As Task(Of Integer)

        Try

            ' The request body is built with JsonConvert's default settings, not with the shared
            ' serializer that reads the responses.
            Dim json = JsonConvert.SerializeObject(user)
            Dim stringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(baseAddress & "users/" & GetAsyncMethodName(), stringContent)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' The integer in the response body is returned unchanged. On failure the
                        ' Catch returns 0 instead, so a server reply of 0 looks the same as an
                        ' error.
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
