' Sends payout data to the web service and reads payout reasons and recipients back. AddPayout
' posts one payout as UTF-8 JSON and reads a single integer from the reply, while the other two
' methods issue GETs and deserialize lists through the shared serializer. Each method throws on a
' non-success status inside its Try, so failures are logged and turned into a default result: 0
' for AddPayout, an empty list otherwise.
Imports System.Net.Http
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function AddPayout(cashPayout As PaidOutTransaction) As Task(Of Integer)
        Try
            ' The payout is serialized with JsonConvert's default settings, not with the shared
            ' serializer used for reading replies.
            Dim values As String = JsonConvert.SerializeObject(cashPayout)
            Dim httpContent As New StringContent(values, System.Text.Encoding.UTF8, "application/json")
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}payouts/AddPayout", httpContent)
            httpResponseMessage.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await httpResponseMessage.Content.ReadAsStreamAsync(), sr As New IO.StreamReader(stream), jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of Integer)(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get 0 both on failure and when the service itself returns 0.
            Return 0
        End Try
    End Function

    Public Async Function PayoutReasons(serverGratuityPayoutReasonId As Integer, driverGratuityPayoutReasonId As Integer, includeAll As Boolean) As Task(Of IEnumerable(Of PaidOutReason))
        Try
            Dim url As String = $"serverGratuityPayoutReasonId={serverGratuityPayoutReasonId}"
            url = $"{url}&driverGratuityPayoutReasonId={driverGratuityPayoutReasonId}"
            ' Booleans interpolate as "True" or "False", so includeAll = True is sent as
            ' "includeAll=True".
            url = $"{url}&includeAll={includeAll}"
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}payouts/PayoutReasons?{url}")
            httpResponseMessage.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await httpResponseMessage.Content.ReadAsStreamAsync(), sr As New IO.StreamReader(stream), jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of PaidOutReason))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PaidOutReason)
        End Try
    End Function

    Public Async Function PayoutRecipients() As Task(Of IEnumerable(Of PaidOutVendor))
        Try
            ' Unlike the order queries, this request sends no parameters, not even the station id.
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}payouts/PayoutRecipients")
            httpResponseMessage.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await httpResponseMessage.Content.ReadAsStreamAsync(), sr As New IO.StreamReader(stream), jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of PaidOutVendor))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PaidOutVendor)
        End Try
    End Function
End Class
