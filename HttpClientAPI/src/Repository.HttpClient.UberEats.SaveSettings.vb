' Posts UberEats settings as UTF-8 JSON to the ubereats route and reads back a JSON Boolean. A
' non-success status or any other exception is logged and becomes False, the same value as a
' server-side refusal.
Imports PosExtensions.UberEats.Models
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository 

    Public Async Function SaveUberEatsSettings(settings As UberEatsSettingsInfo) As Task(Of Boolean)
        
        Dim response As HttpResponseMessage
        Try
            Dim ser = JsonConvert.SerializeObject(settings)
            Dim theContent = New StringContent(ser, Encoding.UTF8, "application/json")
            response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "ubereats/" & GetAsyncMethodName(), theContent)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync,
                  sr As New IO.StreamReader(stream), reader As New JsonTextReader(sr)
                ' The Using block disposes the reader, StreamReader and stream before the value is
                ' returned.
                Return Me.serializer.Deserialize(Of Boolean)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
