' Calls a "users" HTTP endpoint group, building each URL from BaseAddress, the users segment and
' the name returned by GetAsyncMethodName, then reads a JSON body through the shared serializer.
' Each working method checks the status with EnsureSuccessStatusCode, so a non-success reply
' throws into its Catch, which logs through ErrorLog and returns a fallback: an empty list, False
' or 0. Callers cannot tell a failed request from a genuine empty, false or zero answer.
Imports LormeTia
Imports System.Net.Http
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function LoadActivityLog(dto As LoadActivityLogDTO) As Task(Of IEnumerable(Of UserAccessLogInfo))
        Try

            ' The DTO is sent as a UTF-8 JSON request body, so this endpoint is called by POST
            ' rather than with a query string.
            Dim jsonData = JsonConvert.SerializeObject(dto)
            Dim data As New StringContent(jsonData, System.Text.Encoding.UTF8, "application/json")

            ' The route is joined straight onto BaseAddress with no separator, so BaseAddress must
            ' end with a slash.
            Dim response = Await HttpClient.PostAsync($"{BaseAddress }users/{GetAsyncMethodName()}", data)

            response.EnsureSuccessStatusCode()

            ' The body is deserialized straight from the response stream rather than read into a
            ' string first. The nested Using blocks dispose the reader, the StreamReader and the
            ' stream in that order, even when the inner line returns.
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of UserAccessLogInfo))(reader)
                    End Using 'reader
                End Using 'sr
            End Using 'stream

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LoadActivityLog", )
        End Try

        ' Reached only after a caught exception, since the Try returns on success.
        Return New List(Of UserAccessLogInfo)

    End Function

    'fingerprint device

    Public Async Function GetFingerprintsByUser(userId As Integer) As Task(Of IEnumerable(Of EmployeeFingerprint))
        Try

        Catch ex As Exception

        End Try
    End Function


    Public Async Function UserExists(userId As Integer) As Task(Of Boolean)
        Try

            ' For userId 42 the request becomes users/<name>?userId=42.
            Dim query As String = $"userId={userId}"

            Dim response = Await HttpClient.GetAsync($"{BaseAddress }users/{GetAsyncMethodName()}?{query}")

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using 'reader
                End Using 'sr
            End Using 'stream

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UserExists", )
            ' This is the same value the endpoint would send for a missing user, so a failed call
            ' reads as "does not exist".
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns 0 on error
    ''' </summary>
    ''' <returns></returns>
    Public Async Function GetDefaultUserId() As Task(Of Integer)
        Try

            Dim response = Await HttpClient.GetAsync($"{BaseAddress }users/{GetAsyncMethodName()}")

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        ' A body that is not a JSON integer throws here and also ends in the 0
                        ' fallback.
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using 'reader
                End Using 'sr
            End Using 'stream

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetDefaultUserId", )
            Return 0
        End Try
    End Function


    Public Async Function AllowDeleteEmployee(userId As Integer) As Task(Of Boolean)
        Try

            Dim query As String = $"userId={userId}"

            Dim response = Await HttpClient.GetAsync($"{BaseAddress }users/{GetAsyncMethodName()}?{query}")

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using 'reader
                End Using 'sr
            End Using 'stream

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AllowDeleteEmployee", )
            ' A failed request denies the deletion rather than allowing it.
            Return False
        End Try
    End Function

End Class
