' Sends an order ready-time update to the "ubereats/" API route as a GET whose query carries the
' order id and minutes. It returns the server's JSON string reply, or a logged error text on any
' failure.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function UberEatsUpdateOrderReadyTime(orderId As String, minutes As String) As Task(Of String)
        Try
            ' The action segment of the path comes from GetAsyncMethodName, not from a literal.
            Dim url As String = BaseAddress & "ubereats/" & GetAsyncMethodName()
            Dim parms As String = "orderId=" & orderId
            ' For orderId "A1" and minutes "15" the query becomes "orderId=A1&minutes=15".
            parms += "&minutes=" & minutes

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url & "?" & parms)
                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New IO.StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of String)(json)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' Unlike UserFirstLastInitial, the fallback text includes the exception message after
            ' "error - ".
            Return "error - " & ex.Message
        End Try
    End Function


End Class
