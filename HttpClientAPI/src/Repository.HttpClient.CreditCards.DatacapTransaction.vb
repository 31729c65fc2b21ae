' Stamps a Datacap card response with this station's terminal id, posts it as JSON to the
' credit-card endpoint and reads back an integer id. Any exception along the way is logged and
' turned into 0, so callers get a number rather than an error.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class Repository

#Region "HttpClient Call CreditCards Endpoints"

    Public Async Function SaveDataCapCreditCardTransactionAndReturnId(datacapResponse As DatacapResponse) As Task(Of Integer)
        Dim data As Integer

        Try
            With datacapResponse
                ' The terminal id is set before serializing so that the posted JSON carries it.
                .TerminalId = GetPosStationId().ToString
            End With

            Dim requestJson As String = JsonConvert.SerializeObject(datacapResponse)
            Dim content As New StringContent(requestJson, Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "creditcards/SaveDataCapCreditCardTransactionAndReturnId", content)
            ' A non-success status throws here, so control jumps to the catch instead of parsing
            ' an error body as an integer.
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(responseStream)
                    Using js As JsonTextReader = New JsonTextReader(reader)
                        data = serializer.Deserialize(Of Integer)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' 0 is the value callers see whenever the save fails.
            data = 0
        End Try

        Return data
    End Function

#End Region

End Class
