' Sends a WordFilter to the server's onscreenkeyboard/DeleteWordFilter endpoint as a JSON POST and
' reads the server's Boolean reply. It uses the HttpClient, BaseAddress and serializer members
' that Repository holds.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    ''' <summary>
    ''' word filter
    ''' </summary>
    Public Async Function DeleteWordFilter(ByVal wordFilter As WordFilter) As Task(Of Boolean)
        Try
            Dim jsonPayload = JsonConvert.SerializeObject(wordFilter)
            Dim content = New StringContent(jsonPayload, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "onscreenkeyboard/DeleteWordFilter", content)
            ' A non-success status throws here, so it goes to the Catch like any network or parse
            ' failure.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The error is logged and not rethrown. A False result can mean the server answered
            ' false or the call failed.
            ex.WriteErrorLog(, , 64)
            Return False
        End Try
    End Function
End Class
