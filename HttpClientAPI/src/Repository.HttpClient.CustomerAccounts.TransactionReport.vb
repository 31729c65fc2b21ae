' Posts a house-account transaction report request and returns the text the service sends back.
' The DTO is serialized to JSON and posted with the shared HttpClient. The reply is read through
' the shared serializer, and any exception is logged and becomes "error".
Imports LormeTia.DataServiceDTOs
Imports LormeTia.DataServiceEntity
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function HouseAccountTransactionReport(
        houseAccountTransactionReportParams As HouseAccountTransactionReportDTO
        ) As Task(Of String)

        Try
            Dim jsonRequestBody As String = JsonConvert.SerializeObject(houseAccountTransactionReportParams)

            Dim content = New System.Net.Http.StringContent(jsonRequestBody, System.Text.Encoding.UTF8, "application/json")

            Dim response As System.Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customeraccounts/HouseAccountTransactionReport", content)

            ' Throws for a non-2xx status, so the catch below logs it and returns "error" instead
            ' of parsing an error body.
            response.EnsureSuccessStatusCode()

            Using responseStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using textReader As New System.IO.StreamReader(responseStream)
                    Using reader As New JsonTextReader(textReader)
                        ' The body must be a single JSON string token; any other shape throws and
                        ' also ends in "error".
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try

    End Function

End Class
