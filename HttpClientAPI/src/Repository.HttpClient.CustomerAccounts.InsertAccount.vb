' Posts a CustomerAccount as JSON to the customeraccounts endpoint and reads the new customer id
' back as a JSON integer from the response body. Every step runs inside one Try, so any failure is
' logged and never reaches the caller as an exception.
#If NETFX_CORE Then
Imports Windows.Web.Http
Imports Windows.Web.Http.Headers
#Else
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
#End If

Imports System.Text
Imports System.IO

Imports LormeTia

Partial Public Class Repository

    ''' <summary>
    ''' Create customer account and add to DB. Returns the customer id.
    ''' </summary>
    ''' <returns></returns>
    Public Async Function InsertCustomerAccountAndReturnId(customerAccount As CustomerAccount) As Task(Of Integer)

        Try

            Dim myContent = JsonConvert.SerializeObject(customerAccount)
            Dim content = New StringContent(myContent, Encoding.UTF8, "application/json")

            Dim url As String = BaseAddress & "customeraccounts/InsertCustomerAccountAndReturnId"
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(url, content)
                ' A non-success status throws here and lands in the Catch, so only a 2xx response
                ' body is ever parsed as the id.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure (serializing, sending, status or parsing) comes back as 0 instead of an
            ' exception.
            Return 0
        End Try

    End Function

End Class
