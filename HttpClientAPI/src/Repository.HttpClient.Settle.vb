' Gets the summed transaction amount for one order from the settle endpoint as a JSON number, and
' logs any error.
Imports LormeTia
Imports Newtonsoft.Json
Imports HttpClientAPI.Classes.Services
Imports SettingsHelpers
Imports PosExtensions
Imports System.IO

Partial Public Class Repository

    Public Async Function OrderTransactionsTotal(orderId As Integer) As Task(Of Double)
        Try
            Dim parameters = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settle/OrderTransactionsTotal?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
                sr As New StreamReader(stream),
              jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of Double)(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing for a Double is 0.0, so a failed request reads the same as an order with no
            ' transactions.
            Return Nothing
        End Try
    End Function

End Class
