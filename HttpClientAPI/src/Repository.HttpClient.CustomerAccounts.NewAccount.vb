' Posts a customer account as UTF-8 JSON to the customer-accounts save endpoint and reads an
' integer back from the JSON reply. Any failure is logged and returns 0, so 0 covers both a failed
' call and a server reply of 0.
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Partial Public Class Repository
    Public Async Function SaveNewCustomerAccount(customerAccountInfo As CustomerAccount) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(customerAccountInfo)
            Dim content As New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Using _response = Await HttpClient.PostAsync(BaseAddress & "customeraccounts/SaveNewCustomerAccount", content)

                ' A non-success status throws here, sending control to the Catch so no error body
                ' is parsed.
                _response.EnsureSuccessStatusCode()

                Using _stream = Await _response.Content.ReadAsStreamAsync()

                    Using _reader As New StreamReader(_stream)

                        Using _json As New JsonTextReader(_reader)

                            Return serializer.Deserialize(Of Integer)(_json)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception


            WriteErrorLog(ex)
            Return 0

        End Try

    End Function

End Class
