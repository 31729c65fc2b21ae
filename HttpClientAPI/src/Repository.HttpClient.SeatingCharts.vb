' Wraps three seating-chart service calls: two GETs that pass an integer id in the query string,
' and one POST that sends a table status event as JSON. Each reads the response stream through the
' shared serializer. On any exception, each logs it and returns a fixed fallback value instead of
' throwing.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Text

Partial Public Class Repository

    Public Async Function GetSeatingChartNameFromId(seatingChartDetailsId As Integer) As Task(Of String)
        Try
            Dim query As String = "seatingChartDetailsId=" & seatingChartDetailsId
            Using response = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/GetSeatingChartNameFromId?" & query)
                ' A non-success status throws here, and the catch below turns it into the "error"
                ' result.
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of String)(json)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

    Public Async Function GetTableStatus(seatingChartId As Integer) As Task(Of Integer)
        Try
            Dim query As String = "seatingChartId=" & seatingChartId
            Using response = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/GetTableStatus?" & query)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            ' The body must be a bare JSON number; anything else throws and falls
                            ' through to the catch, which returns 0.
                            Return serializer.Deserialize(Of Integer)(json)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the result is 0, the same value a successful call gives for a status of
            ' 0.
            Return 0
        End Try
    End Function

    Public Async Function SaveTableStatusEvent(tableStatusEvent As TableStatusEvent) As Task(Of Integer)
        Try
            ' The event is serialized with JsonConvert's default settings, not with the shared
            ' serializer used to read responses.
            Dim serializedRequest = JsonConvert.SerializeObject(tableStatusEvent)
            Dim requestContent As New StringContent(serializedRequest, Encoding.UTF8, "application/json")

            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "seatingcharts/SaveTableStatusEvent", requestContent)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            ' The service's reply is read as a single integer and returned to the
                            ' caller; 0 again stands for any failure.
                            Return serializer.Deserialize(Of Integer)(json)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
