' Posts the bar tab to the server as JSON and reads back the integer the server returns. Any
' failure is logged and turned into 0, whether it comes from the network, the status code or
' parsing.
Imports LormeTia
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function StartBarTab(barTab As BarTab) As Task(Of Integer)
        Dim rtn As Integer
        Try
            Dim postBodyJson As String = JsonConvert.SerializeObject(barTab)
            Dim postBody As New StringContent(postBodyJson, Encoding.UTF8, "application/json")
            ' The route has no leading slash, so BaseAddress must already end with one for the
            ' joined URL to be valid.
            Dim response As HttpResponseMessage = Await Me.HttpClient.PostAsync(Me.BaseAddress & "bartabs/startbartab", postBody)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        rtn = serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            rtn = 0
        End Try
        Return rtn
    End Function

End Class
