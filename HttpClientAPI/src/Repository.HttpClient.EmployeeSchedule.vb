' Sends employee-schedule requests to a remote service and reads back JSON results: one POST
' carries a serialized print request, and two GETs pass an integer id in the query string. Each
' method builds its URL from BaseAddress, throws on a non-success status, and streams the body
' through the shared serializer field. Every failure is logged and replaced with a fixed fallback
' value rather than rethrown.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports LormeTia.DataServiceDTOs
Imports System.Threading.Tasks
Imports System.Text
Imports System.IO

Partial Public Class Repository

    Public Async Function PrintEmployeeSchedule(dto As PrintEmployeeScheduleDTO) As Task(Of String)

        Try

            Dim strSerialized As String = JsonConvert.SerializeObject(dto)
            ' The DTO travels as a UTF-8 JSON body, and the reply is read as a single JSON string.
            Dim contentPost = New StringContent(strSerialized, Encoding.UTF8, "application/json")
            ' BaseAddress is joined with no separator, so it must already end in a slash for the
            ' route to be well formed.
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}employeeschedule/PrintEmployeeSchedule", contentPost)
            response.EnsureSuccessStatusCode() ' Throw on error code.
            ' The body is streamed into JsonTextReader without being buffered as one string, and
            ' each Using disposes its object even when Return leaves early.
            Using streamToReadFrom As System.IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As StreamReader = New StreamReader(streamToReadFrom)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using

        Catch ex As System.Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Any exception, including a non-success status, ends here, so callers receive this
            ' fixed text in place of the server's reply.
            Return "employee schedule error"

        End Try

    End Function

    Public Async Function ScheduleShiftInUse(shiftId As Integer) As Task(Of Boolean)

        Try

            Dim getParams As String = $"shiftId={shiftId}"
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}employeeschedule/ScheduleShiftInUse?{getParams}")
            response.EnsureSuccessStatusCode() ' Throw on error code.
            Using streamToReadFrom As System.IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As StreamReader = New StreamReader(streamToReadFrom)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As System.Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failed call returns the same False as a shift reported not in use.
            Return False

        End Try

    End Function

    Public Async Function DeleteScheduleEntry(scheduleId As Integer) As Task(Of Boolean)

        Try

            Dim getParams As String = $"scheduleId={scheduleId}"
            ' Unlike the two calls above, the route segment after employeeschedule/ comes from
            ' GetAsyncMethodName() rather than a literal.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}employeeschedule/{GetAsyncMethodName()}?{getParams}")
            response.EnsureSuccessStatusCode() ' Throw on error code.
            Using streamToReadFrom As System.IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As StreamReader = New StreamReader(streamToReadFrom)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As System.Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

End Class
