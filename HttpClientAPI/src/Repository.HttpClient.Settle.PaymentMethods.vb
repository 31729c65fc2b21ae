' Settle-area calls for payment methods: one deletes a method and the other asks whether a method
' is still in use. Both target BaseAddress plus "settle/" plus the GetAsyncMethodName() segment
' and read a JSON Boolean from the response stream. Delete posts the whole TransactionType as
' JSON, while the in-use check passes only the id in the query string. On any exception the error
' is logged and False is returned.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function DeletePaymentMethod(transactionType As TransactionType) As Task(Of Boolean)

        Dim serverResponse As Boolean

        Try

            Dim json = JsonConvert.SerializeObject(transactionType)
            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "settle/" + GetAsyncMethodName(), content)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        serverResponse = serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            serverResponse = False
        End Try

        Return serverResponse

    End Function

    Public Async Function PaymentMethodInUse(transactionTypeId As Integer) As Task(Of Boolean)

        Dim serverResponse As Boolean

        Try

            ' An Integer id needs no URL escaping; for id 42 the request ends in
            ' "?transactionTypeId=42".
            Dim parameters As String = "transactionTypeId=" & transactionTypeId

            Dim response = Await HttpClient.GetAsync(BaseAddress + "settle/" + GetAsyncMethodName() + "?" + parameters)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        serverResponse = serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' False here reads the same as "not in use", so a failed check cannot be told apart
            ' from a clear one.
            ErrorLog.WriteErrorLog(ex)
            serverResponse = False
        End Try

        Return serverResponse
    End Function

End Class
