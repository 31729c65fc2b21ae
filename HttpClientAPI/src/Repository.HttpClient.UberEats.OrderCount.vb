' Asks the ubereats endpoint for an order count and reads it from the JSON body as an Integer with
' the shared serializer. A non-success status or any other error is logged and yields 0, the same
' value as a real count of zero.
Imports System.Runtime.CompilerServices
Imports System.Net.Http
Imports LormeTia.GenericEntities
Imports SettingsHelpers
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function UberEatsOrderCount() As Task(Of Integer)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName("UberEatsOrderCount"))
            response.EnsureSuccessStatusCode
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
End Class
