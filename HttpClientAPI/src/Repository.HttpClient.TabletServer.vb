' Client calls to a "tabletserver/" endpoint under BaseAddress fetch customer receipts to print,
' register a receipt for an order on a printer, and post a print job. The first two use GET with
' query strings, and the third POSTs the job as JSON. All three deserialize the JSON response with
' the shared serializer. On any exception each logs through WriteErrorLog and returns a fallback:
' an empty list, or False. Callers therefore see a failure as "nothing to print" or "not saved",
' not as an exception.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports SettingsHelpers
Imports System.Net.Http.Headers
Imports LormeTia

Partial Public Class Repository
    Public Async Function PrintTabletServerCustomerReceipts() As Task(Of IEnumerable(Of TabletServerCustomerReceipt))
        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "tabletserver/" + GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New StreamReader(responseStream)
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        ' A JSON null body deserializes to Nothing rather than an empty list; only
                        ' the catch path guarantees a non-null result.
                        Return serializer.Deserialize(Of IEnumerable(Of TabletServerCustomerReceipt))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' An empty list lets callers loop over the result without a null check after a
            ' failure.
            Return New List(Of TabletServerCustomerReceipt)()
        End Try
    End Function

    Public Async Function InsertCustomerReceipt(orderId As Integer, printerId As Integer) As Task(Of Boolean)

        Try

            Dim requestMessage = "orderId=" & orderId
            ' For example, orderId 7 and printerId 3 give "orderId=7&printerId=3".
            requestMessage = requestMessage + "&printerId=" & printerId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "tabletserver/" + GetAsyncMethodName() + "?" + requestMessage)
            response.EnsureSuccessStatusCode()

            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New StreamReader(responseStream)
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function SaveTabletServerPrintJob(printJob As TabletServerPrintJob) As Task(Of Boolean)
        Try
            Dim json = JsonConvert.SerializeObject(printJob)
            ' The job is sent as a UTF-8 body with an application/json content type.
            Dim data = New StringContent(json, Text.Encoding.UTF8, "application/json")

            Dim _response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "tabletserver/" + GetAsyncMethodName(), data)
            _response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await _response.Content.ReadAsStreamAsync()
                Using streamReader As New StreamReader(responseStream)
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Nothing in a Boolean function converts to False, so this matches the False fallback
            ' of InsertCustomerReceipt.
            Return Nothing
        End Try
    End Function

End Class
