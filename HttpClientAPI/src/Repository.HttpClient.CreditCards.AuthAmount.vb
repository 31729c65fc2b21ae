' Fetches the post-authorization amount recorded for an authorization number, sending it as an
' escaped query parameter and reading the JSON reply as a Double.
Imports System.IO
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "Async Credit Cards"

    Public Async Function GetDatacapPostAuthAmountFromAuthNumber(ByVal authNumber As String) As Task(Of Double)
        Try
            ' UrlEncode keeps characters such as & or spaces in the number from splitting the
            ' query; a space becomes +, so "A 1" is sent as authNumber=A+1.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "creditcards/getdatacappostauthamountfromauthnumber?authNumber=" & System.Net.WebUtility.UrlEncode(authNumber))
            ' Any non-success status throws here into the Catch below.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jreader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Double)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The error is only logged. The caller gets 0, which looks the same as a real zero
            ' post-authorization amount.
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

End Class
