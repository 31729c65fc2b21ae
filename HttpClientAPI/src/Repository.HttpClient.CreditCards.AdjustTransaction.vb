' Calls the credit card adjust endpoint with a GET request that carries the transaction reference
' and ticket id in the query string. It reads the JSON body into a CreditCardTransaction through
' the shared serializer field. Any failure is logged and turns into Nothing, including a
' non-success status, which EnsureSuccessStatusCode raises as an exception.
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' Returns a credit card tx entry for the given tx reference id
    ''' </summary>
    ''' <param name="txReference"></param>
    ''' <param name="ticketId"></param>
    ''' <returns></returns>
    Public Async Function AdjustByRecordNoTransaction(ByVal txReference As String, ByVal ticketId As Integer) As Task(Of CreditCardTransaction)
        Try
            'api/creditcards/AdjustByRecordNoTransaction(string txReference, int ticketId)
            Dim queryString As String = "txReference=" & Uri.EscapeDataString(If(txReference, String.Empty))
            queryString &= "&ticketId=" & ticketId

            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & $"creditcards/{NameOf(AdjustByRecordNoTransaction)}?" & queryString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New IO.StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of CreditCardTransaction)(reader)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(AdjustByRecordNoTransaction), "C:\Users\builduser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.CreditCards.vb", 524)
            Return Nothing
        End Try
    End Function

End Class
