' Wraps the web service's time-clock endpoints as async repository calls, each sending one request
' and turning the JSON reply into a typed result. Methods that post serialize their argument to a
' JSON body, and lookups send a single integer id in the query string. Every address is built from
' BaseAddress, the "timeclock/" segment and GetAsyncMethodName, and every reply is decoded from
' the response stream by the shared serializer. No method lets an exception escape: each logs the
' failure under its own name and returns an empty or default value instead.
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensionsStandard


Partial Public Class Repository

    ''' <summary>
    ''' Posts the editor criteria and reads back the matching time sheets; on any failure the caller
    ''' gets an empty list rather than an exception.
    ''' </summary>
    Public Async Function TimeSheetEditorData(timeSheetEditorDataDTO As TimeSheetEditorDataDTO) As Task(Of IEnumerable(Of TimeSheet))
        Try
            Dim json = JsonConvert.SerializeObject(timeSheetEditorDataDTO)
            Dim postData As New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "timeclock/" & GetAsyncMethodName("TimeSheetEditorData"), postData)
            ' A non-success status becomes an exception here, so it follows the same
            ' log-and-default path as network or parsing errors.
            response.EnsureSuccessStatusCode()
            ' The body is deserialized straight from the response stream instead of being buffered
            ' as a string; the nested Using blocks dispose the readers after Deserialize has
            ' consumed the stream.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of TimeSheet))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TimeSheetEditorData")
            Return New List(Of TimeSheet)
        End Try
    End Function

    ''' <summary>
    ''' Saves the record and returns whatever integer id the service sends back in its JSON reply.
    ''' </summary>
    Public Async Function SaveTimeSheetRecordAndReturnID(timeSheetRecord As TimeSheet) As Task(Of Integer)
        Try
            Dim json = JsonConvert.SerializeObject(timeSheetRecord)
            Dim postData As New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "timeclock/" & GetAsyncMethodName("SaveTimeSheetRecordAndReturnID"), postData)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveTimeSheetRecordAndReturnID")
            ' On failure the caller sees 0 in place of an id, and the only record of the cause is
            ' the error log entry.
            Return 0
        End Try
    End Function

    Public Async Function GetTimeSheetRecord(timeSheetId As Integer) As Task(Of TimeSheet)
        Try
            ' For an id of 42 the query string is "timeSheetId=42", appended after a "?" to the
            ' method's address.
            Dim qs = "timeSheetId=" & timeSheetId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName("GetTimeSheetRecord") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of TimeSheet)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetTimeSheetRecord")
            ' A new, unpopulated TimeSheet is returned on the error path, so a failed lookup never
            ' hands back Nothing there.
            Return New TimeSheet
        End Try
    End Function

    ''' <summary>
    ''' Posts the schedule criteria and reads back one ScheduleEditorInfo, which falls back to an
    ''' empty instance when the call fails.
    ''' </summary>
    Public Async Function ScheduleData(dto As ScheduleDataDTO) As Task(Of ScheduleEditorInfo)
        Try
            Dim json = JsonConvert.SerializeObject(dto)
            Dim postData As New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "timeclock/" & GetAsyncMethodName("ScheduleData"), postData)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of ScheduleEditorInfo)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ScheduleData")
            Return New ScheduleEditorInfo
        End Try
    End Function

    ''' <summary>
    ''' Works the same way as GetTimeSheetRecord but sends "scheduleId=" in the query string and
    ''' returns a default Schedule when anything fails.
    ''' </summary>
    Public Async Function ScheduleEntry(scheduleId As Integer) As Task(Of Schedule)
        Try
            Dim qs = "scheduleId=" & scheduleId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName("ScheduleEntry") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Schedule)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ScheduleEntry")
            Return New Schedule
        End Try
    End Function

End Class
