' Fetches a call-center order count by GET and reads the JSON reply as an Integer through the
' shared serializer.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Class Repository
    Public Async Function CallCenterOrderCountAtPos() As Task(Of Integer)
        Try
            ' The path is appended directly after BaseAddress, so BaseAddress must end with a
            ' slash for the URL to be well formed.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}callcenter/CallCenterOrderCountAtPos")
            response.EnsureSuccessStatusCode
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader As StreamReader = New StreamReader(stream),
            reader As JsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of Integer)(reader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CallCenterOrderCountAtPos")
            ' Nothing becomes 0 for an Integer result, so a logged failure looks the same to the
            ' caller as a count of zero.
            Return Nothing
        End Try
    End Function
End Class
