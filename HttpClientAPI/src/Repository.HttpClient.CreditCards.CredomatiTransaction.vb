' Posts a credit card transaction as JSON and reads back the integer id the server assigns, using
' the class's shared HttpClient, BaseAddress and serializer.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository

    Public Async Function SaveCredomatiCreditCardTransactionAndReturnId(credomaticTransaction As CredomaticTransaction) As Task(Of Integer)
        Try
            Dim json As String = JsonConvert.SerializeObject(credomaticTransaction)
            Dim content As New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "creditcards/" & "SaveCredomatiCreditCardTransactionAndReturnId", content)
                ' A non-success status throws here and lands in the catch, which logs it instead
                ' of trying to read an error body as an id.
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
            ' Callers get 0 for every failure, the same value a server reply of 0 would give.
            Return 0
        End Try
    End Function
End Class
