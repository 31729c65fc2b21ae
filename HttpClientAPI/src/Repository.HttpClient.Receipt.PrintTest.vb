' Two GET calls to the server's receipt routes, each taking its final route segment from
' GetAsyncMethodName and deserializing a single JSON value from the response stream. One returns
' an item count for an order, the other a Boolean; both log any exception and return a default
' instead of throwing.
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports PosExtensions

Partial Public Class Repository

    Public Async Function OrderItemCount(orderId As Integer) As Task(Of Integer)
        Try
            Dim paramaters As String = ""
            paramaters += "orderId=" & orderId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "receipt/" & GetAsyncMethodName() & "?" & paramaters)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                        reader = New StreamReader(stream),
                        jreader = New JsonTextReader(reader)

                Return serializer.Deserialize(Of Integer)(jreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "OrderItemCount")
            ' Nothing for an Integer is 0, so a failed request looks the same as an order with no
            ' items.
            Return Nothing
        End Try
    End Function

    Public Async Function PrintCustomerReceiptTestDLL() As Task(Of Boolean)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "receipt/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                        reader = New StreamReader(stream),
                        jreader = New JsonTextReader(reader)

                Return serializer.Deserialize(Of Boolean)(jreader)
            End Using
        Catch ex As Exception
            ' The log tag comes from GetAsyncMethodName here, whereas OrderItemCount passes a
            ' fixed string.
            ErrorLog.WriteErrorLog(ex, GetAsyncMethodName())
            Return False
        End Try
    End Function

End Class
