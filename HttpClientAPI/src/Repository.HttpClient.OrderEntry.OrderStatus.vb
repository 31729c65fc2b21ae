' Client-side wrappers that call order-entry endpoints on a web service and turn each JSON reply
' into a plain value. Each method builds its request URL from BaseAddress plus an "orderentry/"
' route. The status update goes as a JSON body and the other calls as query strings. Each method
' then requires a success status and deserializes the response stream with the class's shared
' serializer. Every method catches any exception, writes it to the error log and returns the
' default of its result type, so a failure reaches callers as 0 or False.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Text

Partial Public Class Repository

    Public Async Function AddOrderStatusUpdate(ByVal orderStatusUpdate As OrderStatusUpdate) As Task(Of Integer)

        Try

            ' The whole object is serialized as the POST body, and the endpoint's reply is read
            ' back as an Integer.
            Dim stringOrderStatusUpdate As String = JsonConvert.SerializeObject(orderStatusUpdate)

            Dim ResponseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "orderentry/AddOrderStatusUpdate", New StringContent(stringOrderStatusUpdate, Encoding.UTF8, "application/json"))

            ' A non-success status throws here, which skips reading the body and lands in the
            ' Catch that returns 0.
            ResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await ResponseMessage.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using js As New JsonTextReader(reader)
                        ' The JsonTextReader parses the value directly from the response stream
                        ' without building an intermediate string.
                        Return serializer.Deserialize(Of Integer)(js)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function SavePrepTicket(ByVal orderId As Integer, ByVal prepText As String, prepPrinterId As Integer) As Task(Of Boolean)

        Try

            Dim parameterString As String = "orderId=" & orderId
            ' Free text is escaped so characters such as & or spaces cannot split the query. A
            ' Nothing value is appended as-is, which VB concatenation turns into an empty prepText
            ' parameter.
            parameterString += "&prepText=" & If(prepText Is Nothing, prepText, Uri.EscapeDataString(prepText))
            parameterString += "&prepPrinterId=" & prepPrinterId

            Dim ResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderentry/SavePrepTicket?" & parameterString)

            ResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await ResponseMessage.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using js As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(js)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to False for a Boolean result, so a failed call returns the same
            ' value as a save the server reports as unsuccessful.
            Return Nothing
        End Try

    End Function


    Public Async Function GetOrderTotalByBarTabId(ByVal barTabId As Integer, ByVal vatTax As Boolean) As Task(Of Double)

        Try

            Dim parameterString As String = "barTabId=" & barTabId
            ' A Boolean concatenates as "True" or "False", so the query carries, for example,
            ' vatTax=True.
            parameterString += "&vatTax=" & vatTax

            Dim ResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderentry/GetOrderTotalByBarTabId?" & parameterString)

            ResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await ResponseMessage.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using js As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Double)(js)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing becomes 0.0 for a Double, the same value a tab with a zero total would
            ' return.
            Return Nothing
        End Try

    End Function


    Public Async Function SaveBarTabPreAuth(cardMember As String, amount As Double, ccTransactionId As Integer, orderId As Integer) As Task(Of Integer)

        Try

            Dim parameterString As String = "cardMember=" & If(cardMember Is Nothing, cardMember, Uri.EscapeDataString(cardMember))
            ' Invariant culture keeps a dot as the decimal separator, so 12.5 is sent as "12.5"
            ' rather than "12,5" under a comma-decimal locale.
            parameterString += "&amount=" & amount.ToString(System.Globalization.CultureInfo.InvariantCulture)
            parameterString += "&ccTransactionId=" & ccTransactionId
            parameterString += "&orderId=" & orderId

            Dim ResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderentry/SaveBarTabPreAuth?" & parameterString)

            ResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await ResponseMessage.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using js As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(js)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' On failure this returns 0, the Integer default.
            Return Nothing
        End Try

    End Function

    Public Async Function OrderHasOpenTimeSessions(orderId As Integer) As Task(Of Boolean)

        Try

            Dim parameterString As String = "orderId=" & orderId

            Dim ResponseMessage As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "orderentry/OrderHasOpenTimeSessions?" & parameterString)

            ResponseMessage.EnsureSuccessStatusCode()

            Using stream As Stream = Await ResponseMessage.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using js As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(js)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failure yields False, the same answer as an order with no open time sessions.
            Return Nothing
        End Try

    End Function

End Class
