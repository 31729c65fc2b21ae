' Requests the call-center order count at the point of sale from the API's callcenter endpoint and
' reads the JSON body as an integer, logging any exception and returning 0 instead.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetCallCenterOrderCountAtPos() As Task(Of Integer)
        Try

            ' No status check is made here, so any response body is parsed as an integer. A body
            ' that is not an integer throws and falls to the catch.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "callcenter/callcenterordercountatpos")
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
