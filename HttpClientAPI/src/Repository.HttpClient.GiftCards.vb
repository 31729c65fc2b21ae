' Posts a gift-card log query to the service and returns the deserialized GiftCardServerLog
' records, logging errors instead of throwing them.
Imports System.Collections.Generic
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports LormeTia.DataServiceDTOs
Imports System.Threading.Tasks
Imports System.Text
Imports System.IO

Partial Public Class Repository

    Public Async Function GetGiftCardsServerLog(dto As GetGiftCardsServerLogDTO) As Task(Of IEnumerable(Of GiftCardServerLog))

        Try

            Dim strSerialized As String = JsonConvert.SerializeObject(dto)
            Dim contentPost = New StringContent(strSerialized, Encoding.UTF8, "application/json")
            ' The whole DTO is sent as a UTF-8 JSON body; giftcards/ is appended directly, so
            ' BaseAddress must end with a slash.
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}giftcards/GetGiftCardsServerLog", contentPost)
            response.EnsureSuccessStatusCode() ' Throw on error code.
            Using streamToReadFrom As System.IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As StreamReader = New StreamReader(streamToReadFrom)
                    Using reader = New JsonTextReader(streamReader)
                        ' A JSON null body also deserializes to Nothing here.
                        Return serializer.Deserialize(Of IEnumerable(Of GiftCardServerLog))(reader)
                    End Using
                End Using
            End Using

        Catch ex As System.Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failures return Nothing, not an empty sequence, so callers must check for Nothing
            ' before enumerating.
            Return Nothing

        End Try

    End Function

End Class
