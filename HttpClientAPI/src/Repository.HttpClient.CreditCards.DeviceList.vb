' Fetches the DC Direct device list from the creditcards route and deserializes the streamed JSON
' reply; any failure is logged and returned as Nothing.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository       
    Public Async Function DCDirectDevices() As Task(Of IEnumerable(Of DCDirectDevice))
        Dim response As HttpResponseMessage

        Try
            ' BaseAddress is joined by plain concatenation, so it must end with a slash for this
            ' path to resolve.
            response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "creditcards/dcdirectdevices")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync,
                  sr As New IO.StreamReader(stream), reader As New JsonTextReader(sr)
                Return Me.serializer.Deserialize(Of IEnumerable(Of DCDirectDevice))(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
