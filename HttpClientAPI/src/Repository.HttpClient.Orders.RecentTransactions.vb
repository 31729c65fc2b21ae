' Fetches order data from the web service by GET, tagging each request with the current POS
' station id, and streams the JSON reply through the shared serializer into typed collections.
' Both methods follow the same path: build a query string, send it, throw on a non-success status,
' then deserialize. Any exception is logged and swallowed, so callers receive an empty list rather
' than an error.
Imports System.Net.Http
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function OrderTransactions(orderId As Integer) As Task(Of IEnumerable(Of Transaction))
        Try
            Dim url As String = $"orderId={orderId}"
            ' BaseAddress is joined to the path with no separator, so it must end in a slash; for
            ' order 42 the request reads "orders/OrderTransactions?orderId=42&posstationid="
            ' followed by the station id.
            url = $"{url}&posstationid={Utilities.MiscUtilities.GetPosStationId}"
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}orders/OrderTransactions?{url}")
            httpResponseMessage.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await httpResponseMessage.Content.ReadAsStreamAsync(), sr As New IO.StreamReader(stream), jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of Transaction))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Transaction)
        End Try
    End Function

    Public Async Function RecentOrders(orderCount As Integer) As Task(Of IEnumerable(Of Ticket))
        Try
            Dim url As String = $"orderCount={orderCount}"
            url = $"{url}&posstationid={Utilities.MiscUtilities.GetPosStationId}"
            Dim httpResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}orders/recentorders?{url}")
            httpResponseMessage.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await httpResponseMessage.Content.ReadAsStreamAsync(), sr As New IO.StreamReader(stream), jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of Ticket))(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list here looks the same to callers as a reply with no orders.
            Return New List(Of Ticket)
        End Try
    End Function
End Class
