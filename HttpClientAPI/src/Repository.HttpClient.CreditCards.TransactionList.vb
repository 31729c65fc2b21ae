' Fetches the credit card transactions for one order and transaction with a GET that carries both
' ids in the query string, then streams the JSON body through the shared serializer. Any failure
' is logged and yields an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetCreditCardTransactions(orderId As Integer, transactionId As Integer) As Task(Of IEnumerable(Of CreditCardTransaction))
        Try
            ' Integers are joined without encoding, so orderId 5 and transactionId 9 give
            ' "orderId=5&transactionId=9".
            Dim query As String = "orderId=" & orderId
            query &= "&transactionId=" & transactionId
            Using response = Await HttpClient.GetAsync(BaseAddress & "creditcards/GetCreditCardTransactions?" & query)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of IEnumerable(Of CreditCardTransaction))(json)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing lets callers enumerate the result even after an
            ' error.
            Return New List(Of CreditCardTransaction)
        End Try
    End Function

End Class
