' Posts a customer account payment to the service as JSON and returns the integer the service
' replies with, or 0 after logging any failure. It relies on the class's shared HttpClient,
' BaseAddress and serializer members.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports LormeTia.DataServiceDTOs

Partial Public Class Repository

    Public Async Function SaveCustomerAccountPayment(ByVal dto As SaveCustomerAccountPaymentDTO) As Task(Of Integer)
        Try
            Dim json = JsonConvert.SerializeObject(dto)
            Dim httpContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            ' The endpoint name comes from NameOf, so renaming this method changes the URL it
            ' posts to.
            Dim httpResponse = Await HttpClient.PostAsync(BaseAddress & "customeraccounts/" & NameOf(SaveCustomerAccountPayment), httpContent)
            httpResponse.EnsureSuccessStatusCode()
            Using stream = Await httpResponse.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(SaveCustomerAccountPayment), , 27)
            ' A failed call yields 0, which callers cannot tell apart from a reply of 0.
            Return 0
        End Try
    End Function
End Class
