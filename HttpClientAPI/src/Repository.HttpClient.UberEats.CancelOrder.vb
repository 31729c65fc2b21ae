' Sends an Uber Eats cancel request as a GET with its details in the query string, and returns the
' service's string reply or, after logging the failure, error text.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

    ''' <summary>
    ''' Returns the service's reply as a string, or "error - " plus the exception message if
    ''' anything fails.
    ''' </summary>
    Public Async Function UberEatsCancelOrder(orderId As String, reasonInfo As String, denyOrderType As String, clientErrorCode As String) As Task(Of String)
        Try
            Dim queryString As String = "orderId=" & orderId
            ' Only reasonInfo is escaped, with Nothing sent as empty text; the other three values
            ' go into the URL exactly as given.
            queryString &= "&reasonInfo=" & Uri.EscapeDataString(If(reasonInfo, ""))
            queryString &= "&denyOrderType=" & denyOrderType
            queryString &= "&clientErrorCode=" & clientErrorCode

            ' With orderId "5" and reasonInfo "late order", the query reads
            ' "orderId=5&reasonInfo=late%20order&denyOrderType=…&clientErrorCode=…".
            Using response = Await HttpClient.GetAsync(BaseAddress & "ubereats/" & GetAsyncMethodName("UberEatsCancelOrder") & "?" & queryString)
                ' A non-success status throws here, so it comes back through the catch as error
                ' text.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streamReader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            ' The reply must be a JSON string.
                            Return serializer.Deserialize(Of String)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for the "error - " prefix to tell a failure from a real reply.
            Return "error - " & ex.Message
        End Try

    End Function

End Class
