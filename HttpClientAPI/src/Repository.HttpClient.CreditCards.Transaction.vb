' Fetches one credit card transaction by id with an HTTP GET and deserializes the JSON response
' into a CreditCardTransaction; any failure is logged and yields an empty CreditCardTransaction
' instead of an exception.
Imports System.Net.Http
Imports System.IO
Imports Newtonsoft.Json
Imports LormeTia

Partial Public Class Repository

    Public Async Function GetCreditCardTransaction(transactionId As Integer) As Threading.Tasks.Task(Of CreditCardTransaction)

        Try

            Dim uriQuery As String = $"transactionId={transactionId}"
            ' The route segment comes from NameOf, so renaming the function changes the URL;
            ' BaseAddress is joined with no separator and must end with a slash. For example, id
            ' 42 requests "{BaseAddress}creditcards/GetCreditCardTransaction?transactionId=42".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}creditcards/{NameOf(GetCreditCardTransaction)}?{uriQuery}")
            response.EnsureSuccessStatusCode()


            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Dim _transaction As CreditCardTransaction = serializer.Deserialize(Of CreditCardTransaction)(jsonReader)
                        Return _transaction
                    End Using
                End Using

            End Using

        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Callers get a blank object rather than Nothing, so they cannot tell a failed call
            ' from an empty record by a null check.
            Return New CreditCardTransaction

        End Try

    End Function

End Class
