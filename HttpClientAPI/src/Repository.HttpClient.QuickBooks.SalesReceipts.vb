' Posts and fetches QuickBooks sales receipt data through the shared HttpClient. Each URL is built
' from BaseAddress, the "quickbooks/" segment and the result of GetAsyncMethodName. Each method
' checks the response status, then streams the body through the shared serializer into its return
' type. On any exception it writes the error log under its own name and returns the type's default
' value instead of throwing, so callers see 0, DateTime.MinValue or Nothing rather than an error.
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' Sends the receipt as a JSON body and returns the Integer the server writes back; a failure
    ''' comes back as 0, which a caller cannot tell apart from a real zero reply.
    ''' </summary>
    Public Async Function SaveQuickBooksSalesReceipt(quickBooksSalesReceipt As QuickBooksSalesReceipt) As Task(Of Integer)

        Try
            Dim json As String = JsonConvert.SerializeObject(quickBooksSalesReceipt)
            Dim content As Net.Http.StringContent = New Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim responseMessage As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName(), content)

            ' Turns any non-success status into an HttpRequestException, so an error body is never
            ' deserialized and the Catch below handles it instead.
            responseMessage.EnsureSuccessStatusCode()
            ' The body is read as a stream rather than a string; the nested Using blocks dispose
            ' the JSON reader, StreamReader and stream in reverse order once Return leaves them.
            Using stream As System.IO.Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveQuickBooksSalesReceipt")
            ' In an Integer-returning Async Function, Nothing yields 0.
            Return Nothing
        End Try

    End Function

    Public Async Function GetQuickBooksSalesReceipts() As Task(Of IEnumerable(Of QuickBooksSalesReceipt))

        Try
            Dim responseMessage As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName())

            responseMessage.EnsureSuccessStatusCode()
            Using stream As System.IO.Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of QuickBooksSalesReceipt))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetQuickBooksSalesReceipts")
            ' Unlike the methods in the receipt file, failure here yields Nothing rather than an
            ' empty list, so callers must check for Nothing before enumerating.
            Return Nothing
        End Try

    End Function

    Public Async Function QuickBooksOnlineLastUpdate() As Task(Of DateTime)

        Try
            Dim responseMessage As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName())

            responseMessage.EnsureSuccessStatusCode()
            Using stream As System.IO.Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of DateTime)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "QuickBooksOnlineLastUpdate")
            ' Nothing becomes DateTime.MinValue here, which is what a caller receives instead of
            ' an exception.
            Return Nothing
        End Try

    End Function

End Class
