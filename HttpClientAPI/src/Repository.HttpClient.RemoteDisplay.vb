' Makes two calls to the server's remotedisplay endpoints: a GET that fetches the last bumped
' order id for a prep printer, and a POST that sends a ticket-loading request as JSON and reads
' back log info. Both use the class's shared HttpClient, BaseAddress and serializer. Each streams
' the response body straight into the JSON reader. Each logs any exception rather than throwing
' it.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository

    Public Async Function GetLastBumpedOrderId(prepPrinterId As Integer) As Task(Of Integer)
        Try
            ' An Integer needs no URL escaping; for 5 the request goes to BaseAddress followed by
            ' "remotedisplay/GetLastBumpedOrderId?prepPrinterId=5".
            Dim query As String = "prepPrinterId=" & prepPrinterId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "remotedisplay/" & "GetLastBumpedOrderId" & "?" & query)
                response.EnsureSuccessStatusCode()

                Using s As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' 0 is returned for any failure, so it cannot be told apart from a real reply of 0.
            Return 0
        End Try
    End Function

    Public Async Function RemoteDisplayLoadTickets(remoteDisplayLoadTicketsDTO As RemoteDisplayLoadTicketsDTO) As Task(Of RemoteDisplayLogInfo)
        Try
            Dim json As String = JsonConvert.SerializeObject(remoteDisplayLoadTicketsDTO)
            Dim content As New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "remotedisplay/" & "RemoteDisplayLoadTickets", content)
                response.EnsureSuccessStatusCode()

                Using s As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of RemoteDisplayLogInfo)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure yields a new default RemoteDisplayLogInfo rather than Nothing, so callers
            ' can read the result without a null check.
            Return New RemoteDisplayLogInfo
        End Try
    End Function
End Class
