' Sends payout reasons and payout recipients to a web API and reads hourly sales chart data back
' from it. Each method builds a URL from BaseAddress and either posts the object as JSON or sends
' a GET with a query string. It then checks the status with EnsureSuccessStatusCode and
' deserializes the body through the shared serializer. Any exception is logged through ErrorLog
' and turned into a default result (0, False or an empty list), so callers never see an exception
' from these methods.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SettingsHelpers
Imports Newtonsoft.Json
Imports LormeTia
Imports PosExtensionsStandard

Partial Public Class Repository

    ''' <summary>
    ''' Serializes the reason to JSON, POSTs it and reads the response body as a single integer. A
    ''' non-success status, a network error or a body that is not an integer is logged and returns
    ''' 0.
    ''' </summary>
    Public Async Function InsertPayoutReasonAndReturnID(payoutReason As PaidOutReason) As Task(Of Integer)
        Try

            Dim payloadPayoutReason As String = JsonConvert.SerializeObject(payoutReason)
            Dim contentPayoutReason As New StringContent(payloadPayoutReason, System.Text.Encoding.UTF8, "application/json")
            ' The route is "payouts/" followed directly by whatever GetAsyncMethodName returns,
            ' with no separator added, so BaseAddress must end in a slash.
            Dim responsePayoutReason As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "payouts/" & GetAsyncMethodName(), contentPayoutReason)
            ' Throws HttpRequestException on a non-success status, which lands in the Catch block
            ' below, so error response bodies are never parsed.
            responsePayoutReason.EnsureSuccessStatusCode()
            ' Streams the body into a JsonTextReader instead of reading it as a string. The nested
            ' Using blocks dispose the JSON reader, the stream reader and the stream even though
            ' Return leaves from the innermost block.
            Using streamPayoutReason = Await responsePayoutReason.Content.ReadAsStreamAsync()
                Using streamReaderPayoutReason = New IO.StreamReader(streamPayoutReason)
                    Using jsonTextReaderPayoutReason = New JsonTextReader(streamReaderPayoutReason)
                        Return serializer.Deserialize(Of Integer)(jsonTextReaderPayoutReason)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same flow as InsertPayoutReasonAndReturnID, but it posts a PaidOutVendor. It returns 0 on
    ''' any failure.
    ''' </summary>
    Public Async Function InsertPayoutRecipientAndReturnID(payoutVendor As PaidOutVendor) As Task(Of Integer)
        Try

            Dim payloadPayoutVendor As String = JsonConvert.SerializeObject(payoutVendor)
            Dim contentPayoutVendor As New StringContent(payloadPayoutVendor, System.Text.Encoding.UTF8, "application/json")
            Dim responsePayoutVendor As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "payouts/" & GetAsyncMethodName(), contentPayoutVendor)
            responsePayoutVendor.EnsureSuccessStatusCode()
            Using streamPayoutVendor = Await responsePayoutVendor.Content.ReadAsStreamAsync()
                Using streamReaderPayoutVendor = New IO.StreamReader(streamPayoutVendor)
                    Using jsonTextReaderPayoutVendor = New JsonTextReader(streamReaderPayoutVendor)
                        Return serializer.Deserialize(Of Integer)(jsonTextReaderPayoutVendor)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Posts the changed vendor and expects a JSON boolean back. False covers both a false sent by
    ''' the server and any exception.
    ''' </summary>
    Public Async Function UpdatePayoutRecipient(payoutVendor As PaidOutVendor) As Task(Of Boolean)
        Try

            Dim payloadPayoutVendor As String = JsonConvert.SerializeObject(payoutVendor)
            Dim contentPayoutVendor As New StringContent(payloadPayoutVendor, System.Text.Encoding.UTF8, "application/json")
            Dim responsePayoutVendor As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "payouts/" & GetAsyncMethodName(), contentPayoutVendor)
            responsePayoutVendor.EnsureSuccessStatusCode()
            Using streamPayoutVendor = Await responsePayoutVendor.Content.ReadAsStreamAsync()
                Using streamReaderPayoutVendor = New IO.StreamReader(streamPayoutVendor)
                    Using jsonTextReaderPayoutVendor = New JsonTextReader(streamReaderPayoutVendor)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReaderPayoutVendor)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function ChartSalesByHourData(vatTax As Boolean, reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByHourInfo))
        Try

            ' CStr of a Boolean gives "True" or "False". For example, vatTax True with
            ' reportsIncludeGratuities False yields "vatTax=True&reportsIncludeGratuities=False",
            ' so the server must accept that casing.
            Dim query As String = "vatTax=" & CStr(vatTax)
            query = query & "&reportsIncludeGratuities=" & CStr(reportsIncludeGratuities)
            ' Unlike the payout methods, this route is fixed and sends its inputs as query
            ' parameters through GET rather than as a JSON body.
            Dim responseChart As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "charts/ChartSalesByHourData?" & query)
            responseChart.EnsureSuccessStatusCode()
            Using streamChart = Await responseChart.Content.ReadAsStreamAsync()
                Using streamReaderChart = New IO.StreamReader(streamChart)
                    Using jsonTextReaderChart = New JsonTextReader(streamReaderChart)
                        ' A body of JSON null, or an empty body, deserializes to Nothing here
                        ' rather than to an empty list. An empty list is only guaranteed on the
                        ' Catch path.
                        Return serializer.Deserialize(Of IEnumerable(Of ChartSalesByHourInfo))(jsonTextReaderChart)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of ChartSalesByHourInfo)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as UpdatePayoutRecipient but with a PaidOutReason payload. The locals
    ''' named for the vendor hold the reason.
    ''' </summary>
    Public Async Function UpdatePayoutReason(payoutReason As PaidOutReason) As Task(Of Boolean)
        Try

            Dim payloadPayoutVendor As String = JsonConvert.SerializeObject(payoutReason)
            Dim contentPayoutVendor As New StringContent(payloadPayoutVendor, System.Text.Encoding.UTF8, "application/json")
            Dim responsePayoutVendor As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "payouts/" & GetAsyncMethodName(), contentPayoutVendor)
            responsePayoutVendor.EnsureSuccessStatusCode()
            Using streamPayoutVendor = Await responsePayoutVendor.Content.ReadAsStreamAsync()
                Using streamReaderPayoutVendor = New IO.StreamReader(streamPayoutVendor)
                    Using jsonTextReaderPayoutVendor = New JsonTextReader(streamReaderPayoutVendor)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReaderPayoutVendor)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
