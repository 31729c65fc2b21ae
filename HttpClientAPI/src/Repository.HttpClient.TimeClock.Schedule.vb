' Sends time-clock requests to the service: two methods POST a JSON body and one GETs with a user
' id in the query, and each reads back a JSON integer. All three follow one pattern: build the URL
' from BaseAddress, throw on a non-success status, deserialize through the shared serializer, and
' on any exception log it and return 0. Because of that, a caller cannot tell a failure from a
' genuine zero.
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository 

    Public Async Function SaveScheduleEntry(schedule As Schedule) As Task(Of Integer)
        Dim response As HttpResponseMessage

        Try
            Dim ser = JsonConvert.SerializeObject(schedule)
            Dim theContent = New StringContent(ser, Encoding.UTF8, "application/json")
            ' The route's last segment comes from GetAsyncMethodName(), so the endpoint called
            ' depends on what that returns here.
            response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "timeclock/" & GetAsyncMethodName(), theContent)
            ' On a non-2xx status this throws HttpRequestException, which the Catch below turns
            ' into a logged 0.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync,
                  sr As New IO.StreamReader(stream), reader As New JsonTextReader(sr)
                Return Me.serializer.Deserialize(Of Integer)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function CopySchedule(dto As CopyScheduleDTO) As Task(Of Integer)
        Dim response As HttpResponseMessage

        Try
            Dim ser = JsonConvert.SerializeObject(dto)
            Dim theContent = New StringContent(ser, Encoding.UTF8, "application/json")
            response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "timeclock/" & GetAsyncMethodName(), theContent)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync,
                  sr As New IO.StreamReader(stream), reader As New JsonTextReader(sr)
                Return Me.serializer.Deserialize(Of Integer)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function GetUserOpenOrdersCount(userId As Integer) As Task(Of Integer)
        Dim response As HttpResponseMessage
        Try
            ' An Integer needs no URL encoding; userId 42 gives BaseAddress &
            ' "timeclock/GetUserOpenOrdersCount?userId=42".
            Dim parameters = "userId=" & userId
            response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "timeclock/GetUserOpenOrdersCount?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync,
                  sr As New IO.StreamReader(stream), reader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of Integer)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
