' Wraps the server's time-clock endpoints as async calls on the partial Repository, using its
' shared HttpClient, BaseAddress and serializer. Each method builds a request under BaseAddress &
' "timeclock/". It either POSTs a DTO as UTF-8 JSON or sends integer parameters in a GET query
' string, then reads the response body as one JSON value. Any failure, including a non-success
' status code, is logged through ErrorLog and turned into a fallback return value rather than an
' exception, so callers must check for that value.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Sends the whole DTO as the JSON request body. The response body must itself be a JSON string
    ''' literal, because it is deserialized as String rather than as an object.
    ''' </summary>
    Public Async Function TimeCardByUser(dto As TimeCardByUserDTO) As Task(Of String)
        Try
            Dim json = JsonConvert.SerializeObject(dto)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim message = Await HttpClient.PostAsync(BaseAddress & "timeclock/TimeCardByUser", content)
            ' Throws on a non-2xx status, so that case falls into the Catch and yields "error"
            ' just like network or parse failures.
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jtr As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers detect failure by comparing against this exact text. Every String-returning
            ' method in this file returns the same value on failure.
            Return "error"
        End Try
    End Function

    Public Async Function TimeClockTimeCard(dto As TimeCardTimeClockDTO) As Task(Of String)
        Try
            Dim json = JsonConvert.SerializeObject(dto)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim message = Await HttpClient.PostAsync(BaseAddress & "timeclock/TimeClockTimeCard", content)
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jtr As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

    Public Async Function ScheduleByUser(startDay As Integer, userId As Integer) As Task(Of String)
        Try
            ' Both parameters are integers, so they need no URL escaping. For example, startDay 3
            ' and userId 17 give "timeclock/ScheduleByUser?startDay=3&userId=17".
            Dim query = $"startDay={startDay}"
            query &= $"&userId={userId}"
            Dim message = Await HttpClient.GetAsync(BaseAddress & $"timeclock/ScheduleByUser?{ query }")
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jtr As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

    Public Async Function NonCashGratuitiesTimeClockReport(userId As Integer) As Task(Of String)
        Try
            Dim query = $"userId={userId}"
            Dim message = Await HttpClient.GetAsync(BaseAddress & $"timeclock/NonCashGratuitiesTimeClockReport?{ query }")
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jtr As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function


#Disable Warning BC40000 ' Type or member is obsolete
    Public Async Function TimeSheetEntriesExist(permissionId As Integer) As Task(Of Boolean)
        Try
            Dim query = $"permissionId={permissionId}"
            ' The route segment comes from GetAsyncMethodName() rather than a literal, and the
            ' obsolete-member warning BC40000 is suppressed only around this method.
            Dim message = Await HttpClient.GetAsync(BaseAddress & $"timeclock/{GetAsyncMethodName()}?{ query }")
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jtr As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jtr)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False doubles as the failure value, so a failed request returns the same result as a
            ' successful response of False.
            Return False
        End Try
    End Function
#Enable Warning BC40000 ' Type or member is obsolete

End Class
