' Asks the web service's bartabs/GetBarTabId route for the tab id tied to an order, and reads the
' JSON reply straight from the response stream into an integer.
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository
    Public Async Function GetBarTabId(orderId As Integer) As Task(Of Integer)
        Try
            Dim query = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "bartabs/GetBarTabId?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure, including a non-success status, is logged and returned as 0, which
            ' looks the same as a 0 sent by the service.
            Return 0
        End Try
    End Function

End Class
