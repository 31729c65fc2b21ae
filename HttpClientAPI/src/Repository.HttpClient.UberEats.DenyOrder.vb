' Denies an Uber Eats order by sending its id, the reason text, the deny type and an error code as
' query parameters of a GET request. It then reads the reply as a single JSON string. It uses the
' shared HttpClient, BaseAddress and serializer of the partial Repository class. Failures are
' logged and returned as text, so callers must check the returned string for errors.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Deny an Uber Eats order
    ''' </summary>
    Public Async Function UberEatsDenyOrder(orderId As String, reasonInfo As String, denyOrderType As String, clientErrorCode As String) As Task(Of String)
        ' Only reasonInfo goes through EscapeDataString, with null turned into empty. The other
        ' three values are appended unchanged.
        Dim parameters As String = "orderId=" + orderId
        parameters += "&reasonInfo=" + System.Uri.EscapeDataString(If(reasonInfo, ""))
        parameters += "&denyOrderType=" + denyOrderType
        parameters += "&clientErrorCode=" + clientErrorCode

        Try
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + $"ubereats/{GetAsyncMethodName}" + "?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' The body must be a JSON string literal. For example, a body of "ok"
                            ' in quotes returns ok.
                            Return serializer.Deserialize(Of String)(reader)

                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The "error - " prefix followed by the exception message is the only sign of failure
            ' that reaches the caller.
            Return "error - " + ex.Message
        End Try

    End Function

End Class
