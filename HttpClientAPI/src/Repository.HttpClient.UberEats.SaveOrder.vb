' Asks the ubereats route to save the order with the given id and returns the integer the service
' sends back, or 0 after logging if the request or parsing fails.
Imports LormeTia
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function SaveUberEatsOrderToPos(id As String) As Task(Of Integer)
        Try

            Dim stringParameters = $"id={id}"

            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "ubereats/" & GetAsyncMethodName() & "?" & stringParameters)
            response.EnsureSuccessStatusCode()
            Using responseStream = Await response.Content.ReadAsStreamAsync

                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' 0 doubles as the failure signal, so a caller cannot tell it from a genuine 0 reply.
            Return 0
        End Try
    End Function

End Class
