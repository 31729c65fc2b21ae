' Sends gift-card server-log requests to the HTTP API and reads one JSON boolean back from each.
' Voiding a log entry and printing a balance send their arguments in a GET query string, while
' saving a log posts the whole object as JSON. Every method follows the same path: build the URL
' from BaseAddress, throw on a non-success status, and stream the body through the shared
' serializer. Any exception is written to the error log and turned into False, so callers see the
' same result for a server "false" and a failed call.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Partial Public Class Repository
 
    Public Async Function VoidGiftCardServerLog(giftCardServerLogId As Integer, orderId As Integer, amount As Double, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean) As Task(Of Boolean)
        Try
            Dim query = "giftCardServerLogId=" & giftCardServerLogId
            query &= "&orderId=" & orderId
            ' Invariant culture keeps a period as the decimal separator whatever the machine
            ' locale, so 12.5 is sent as "12.5" rather than "12,5".
            query &= "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Concatenating a Boolean writes "True" or "False" into the query.
            query &= "&autoSettleFractionalBalance=" & autoSettleFractionalBalance
            query &= "&autoSettleOrdersWithNoTransactions=" & autoSettleOrdersWithNoTransactions
            Dim response = Await Me.HttpClient.GetAsync(BaseAddress & "giftcards/VoidGiftCardServerLog?" & query)
            ' A non-2xx status throws here, which sends control to the Catch block and the False
            ' result.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        ' The body is expected to be a bare JSON boolean such as true.
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "VoidGiftCardServerLog")
            Return False
        End Try
    End Function
    Public Async Function SaveGiftCardServerLog(giftCardServerLog As GiftCardServerLog) As Task(Of Boolean)
        Try
            ' JsonConvert with its default settings builds the request body, while the shared
            ' serializer only reads the reply.
            Dim json = JsonConvert.SerializeObject(giftCardServerLog)
            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await Me.HttpClient.PostAsync(BaseAddress & "giftcards/SaveGiftCardServerLog", content)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveGiftCardServerLog")
            Return False
        End Try
    End Function
    Public Async Function PrintGIFTePayBalance(balance As Double, amount As Double, giftCardStripe As String, responseCode As String, reference As String, tranCode As Enums.eGIFTePayTranCode) As Task(Of Boolean)
        Try
            Dim query = "balance=" & balance.ToString(Globalization.CultureInfo.InvariantCulture)
            query &= "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            ' A Nothing value is sent as an empty string, and escaping keeps characters such as &
            ' or = in the stripe from splitting the query.
            query &= "&giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, String.Empty))
            query &= "&responseCode=" & Uri.EscapeDataString(If(responseCode, String.Empty))
            query &= "&reference=" & Uri.EscapeDataString(If(reference, String.Empty))
            ' Concatenating an enum writes its underlying numeric value, not its member name.
            query &= "&tranCode=" & tranCode
            Dim response = Await Me.HttpClient.GetAsync(BaseAddress & "giftcards/PrintGIFTePayBalance?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PrintGIFTePayBalance")
            Return False
        End Try
    End Function

End Class
