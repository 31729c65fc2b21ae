' Posts a signature-slip print request to the creditcards endpoint and returns the server's list
' of strings. The DTO is sent as UTF-8 JSON, and the reply is streamed through the shared
' serializer. Any failure, including a non-success status, is logged and turns into an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function PrintCreditCardSignatureSlip(dto As PrintCreditCardSignatureSlipDTO) As Task(Of IEnumerable(Of String))

        Dim serverResponse As IEnumerable(Of String)

        Try

            Dim json = JsonConvert.SerializeObject(dto)

            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "creditcards/PrintCreditCardSignatureSlip", content)

            ' Throws on a non-success status, so the catch below handles it the same way as a
            ' network error.
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync

                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        serverResponse = serializer.Deserialize(Of IEnumerable(Of String))(reader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            serverResponse = New List(Of String)
        End Try

        Return serverResponse
    End Function

End Class
