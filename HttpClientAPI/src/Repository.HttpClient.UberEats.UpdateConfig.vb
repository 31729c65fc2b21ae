' Posts an Uber Eats integration configuration object as JSON and returns the service's string
' reply, or the text "error" after logging any failure.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports System.Threading.Tasks
Imports System.IO
Imports System.Text
Partial Public Class Repository

    Public Async Function UberEatsUpdateIntegrationConfig(info As PosExtensions.UberEatsGetIntegrationConfigInfo.Rootobject) As Task(Of String)

        Try

            Dim strSerialized As String = JsonConvert.SerializeObject(info)
            Dim contentPost = New StringContent(strSerialized, Encoding.UTF8, "application/json")
            ' The route after ubereats/ comes from GetAsyncMethodName(). The body is serialized
            ' with JsonConvert's static settings, while the reply is read with the serializer
            ' field.
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}ubereats/{GetAsyncMethodName()}", contentPost)
            response.EnsureSuccessStatusCode() ' Throw on error code.
            Using streamToReadFrom As System.IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As StreamReader = New StreamReader(streamToReadFrom)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using

        Catch ex As System.Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Non-success statuses, network faults and unreadable JSON all end here after
            ' WriteErrorLog records the exception.
            Return "error"

        End Try

    End Function

End Class
