' Tells the API to accept an UberEats order with a preparation time in minutes, and returns the
' server's string reply. The query string carries the order id, minutes, externalId and
' acceptedBy. The request goes to a route under "ubereats/" whose last segment comes from
' GetAsyncMethodName. The response body is deserialized as a JSON string. Failures do not throw to
' the caller; they are logged and reported in-band as an "error - " string.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function UberEatsAcceptOrder(ByVal uberEatsOrderId As String, ByVal minutes As Integer,
                                               externalId As String, acceptedBy As String) As Task(Of String)
        ' result is only assigned in the Catch, because the success path returns from inside the
        ' Using blocks.
        Dim result As String
        Try
            ' Only externalId and acceptedBy are escaped, with Nothing turned into an empty value,
            ' so "front desk" is sent as "front%20desk". The order id and minutes go in as-is, so
            ' the id must already be URL-safe.
            Dim urlParams As String = "uberEatsOrderId=" & uberEatsOrderId & "&minutes=" & minutes & "&externalId=" & System.Uri.EscapeDataString(If(externalId, String.Empty)) & "&acceptedBy=" & System.Uri.EscapeDataString(If(acceptedBy, String.Empty))
            Dim response As HttpResponseMessage = Await HttpClient.
                GetAsync(BaseAddress &
                         "ubereats/" & GetAsyncMethodName("UberEatsAcceptOrder") &
                         "?" & urlParams)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        ' The body must be a JSON string literal; a JSON null would come back as
                        ' Nothing.
                        Return serializer.Deserialize(Of String)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UberEatsAcceptOrder")
            ' Callers must check for the "error - " prefix to spot a failure, since no exception
            ' reaches them.
            result = "error - " & ex.Message
        End Try
        Return result
    End Function

End Class
