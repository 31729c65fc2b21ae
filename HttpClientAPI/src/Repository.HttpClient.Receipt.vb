' Fetches receipt lists over the shared HttpClient from the "receipt/" endpoints: discount log
' entries for one order and the foreign currency list. Both methods follow the same path of
' request, status check and streamed deserialization through the shared serializer. On any
' exception they log the error and return an empty List, so callers can enumerate the result
' without checking for Nothing.
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function GetDiscountsLogCustomerReceipt(orderId As Integer) As Task(Of IEnumerable(Of DiscountsLog))

        Try

            ' The Integer is concatenated as its plain digits, so orderId 1042 gives
            ' "orderId=1042" and no URL encoding is needed.
            Dim params As String = "orderId=" & orderId
            Dim responseMessage As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "receipt/" & GetAsyncMethodName() & "?" & params)

            ' A non-success status throws here and ends in the empty-list fallback, so an empty
            ' result may mean either no discounts or a failed request.
            responseMessage.EnsureSuccessStatusCode()
            Using stream As System.IO.Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of DiscountsLog))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetDiscountsLogCustomerReceipt")
            Return New List(Of DiscountsLog)
        End Try

    End Function

    Public Async Function GetForeignCurrencyListReceipt() As Task(Of IEnumerable(Of ForeignCurrency))

        Try
            Dim responseMessage As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "receipt/" & GetAsyncMethodName())

            responseMessage.EnsureSuccessStatusCode()
            Using stream As System.IO.Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of ForeignCurrency))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetForeignCurrencyListReceipt")
            ' An empty list rather than Nothing keeps failure indistinguishable from a server that
            ' has no currencies.
            Return New List(Of ForeignCurrency)
        End Try

    End Function

End Class
