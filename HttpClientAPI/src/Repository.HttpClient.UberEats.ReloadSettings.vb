' Sends a GET request to the ubereats route, using the segment from GetAsyncMethodName and no
' query, and returns the Boolean the server sends back. A non-success status, network error or
' unreadable body is logged through ErrorLog and yields False, the same value as a server-side
' false.
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports LormeTia

Imports Newtonsoft.Json

Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function ReloadSettingsUberEats() As Task(Of Boolean)

        Try

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName())

                response.EnsureSuccessStatusCode()

                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception ' Deserialize can only throw an exception, not return nothing
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
