' Adds four async calls to the Repository class, each hitting a "roomcharge/" endpoint on the web
' service through the shared HttpClient and BaseAddress. Three of them pass their arguments in a
' GET query string, and one posts a JSON body. Each reads the JSON reply through the shared
' serializer. Any exception on the way is logged and replaced by a marker value, "error" or 0, so
' callers must check for that value instead of catching.
Imports LormeTia
Partial Public Class Repository

    ''' <summary>
    ''' Requests a signature slip for a room charge and returns the server's string reply, or the
    ''' literal "error" when the request, status check or deserialization fails.
    ''' </summary>
    Public Async Function CloudbedsSignatureSlip(ByVal roomChargeId As Integer, ByVal orderId As Integer, ByVal serverId As Integer, ByVal cashierId As Integer, ByVal amount As Double, ByVal gratuity As Double, ByVal roomNum As String, ByVal folio As String) As Task(Of String)
        Try
            Dim strQueryString As String
            strQueryString = "roomChargeId=" & roomChargeId
            strQueryString &= "&orderId=" & orderId
            strQueryString &= "&serverId=" & serverId
            strQueryString &= "&cashierId=" & cashierId
            ' Doubles are formatted with the invariant culture, so 12.5 is sent as "12.5" and not
            ' "12,5" on a machine set to a comma-decimal locale. Integers are sent as their plain
            ' digits.
            strQueryString &= "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            strQueryString &= "&gratuity=" & gratuity.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Nothing becomes an empty value, because Uri.EscapeDataString throws on a null
            ' argument. Escaping keeps characters such as '&' or spaces from breaking the query,
            ' for example "A&B" goes out as "A%26B".
            strQueryString &= "&roomNum=" & Uri.EscapeDataString(If(roomNum, ""))
            strQueryString &= "&folio=" & Uri.EscapeDataString(If(folio, ""))

            Dim _response = Await HttpClient.GetAsync(BaseAddress & "roomcharge/cloudbedssignatureslip?" & strQueryString)
            ' A non-2xx status throws here and lands in the Catch, so HTTP failures and network
            ' failures both reach the caller as "error".
            _response.EnsureSuccessStatusCode()

            ' The body must be a JSON string token. Any other JSON shape makes Deserialize throw,
            ' which also yields "error". The nested Using blocks dispose the JSON reader, the
            ' stream reader and the stream in reverse order of creation.
            Using stream = Await _response.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(stream)
                    Using reader = New Newtonsoft.Json.JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

    ''' <summary>
    ''' Sends the room charge details and returns the id the server reports for the new record. A
    ''' return of 0 means the call failed and the exception was logged.
    ''' </summary>
    Public Async Function RoomChargeInsertAndReturnId(ByVal orderId As Integer, ByVal roomNumber As String, ByVal folio As String, ByVal folioNumber As Integer, ByVal amount As Double, ByVal gratuityAmount As Double, ByVal pmsResponse As String, ByVal pmsSent As String, ByVal userId As Integer, ByVal posStationId As Integer) As Task(Of Integer)
        Try
            Dim strQueryString As String
            strQueryString = "orderId=" & orderId
            strQueryString &= "&roomNumber=" & Uri.EscapeDataString(If(roomNumber, ""))
            strQueryString &= "&folio=" & Uri.EscapeDataString(If(folio, ""))
            strQueryString &= "&folioNumber=" & folioNumber
            strQueryString &= "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            strQueryString &= "&gratuityAmount=" & gratuityAmount.ToString(Globalization.CultureInfo.InvariantCulture)
            strQueryString &= "&pmsResponse=" & Uri.EscapeDataString(If(pmsResponse, ""))
            strQueryString &= "&pmsSent=" & pmsSent
            strQueryString &= "&userId=" & userId
            strQueryString &= "&posStationId=" & PosExtensions.Utilities.MiscUtilities.GetPosStationId()

            Dim _response = Await HttpClient.GetAsync(BaseAddress & "roomcharge/RoomChargeInsertAndReturnId?" & strQueryString)
            _response.EnsureSuccessStatusCode()

            Using stream = Await _response.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(stream)
                    Using reader = New Newtonsoft.Json.JsonTextReader(streamReader)
                        ' The body must be a JSON number that fits an Integer. Otherwise the Catch
                        ' returns 0.
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Builds the same query as CloudbedsSignatureSlip but sends it to the PrintPmsSignatureSlip
    ''' route, with the same "error" result on failure.
    ''' </summary>
    Public Async Function PrintPmsSignatureSlip(ByVal roomChargeId As Integer, ByVal orderId As Integer, ByVal serverId As Integer, ByVal cashierId As Integer, ByVal amount As Double, ByVal gratuity As Double, ByVal roomNum As String, ByVal folio As String) As Task(Of String)
        Try
            Dim strQueryString As String

            strQueryString = "roomChargeId=" & roomChargeId
            strQueryString &= "&orderId=" & orderId
            strQueryString &= "&serverId=" & serverId
            strQueryString &= "&cashierId=" & cashierId
            strQueryString &= "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            strQueryString &= "&gratuity=" & gratuity.ToString(Globalization.CultureInfo.InvariantCulture)
            strQueryString &= "&roomNum=" & Uri.EscapeDataString(If(roomNum, ""))
            strQueryString &= "&folio=" & Uri.EscapeDataString(If(folio, ""))

            Dim _response = Await HttpClient.GetAsync(BaseAddress & "roomcharge/PrintPmsSignatureSlip?" & strQueryString)
            _response.EnsureSuccessStatusCode()

            Using stream = Await _response.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(stream)
                    Using reader = New Newtonsoft.Json.JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try

    End Function

    ''' <summary>
    ''' Serializes the transaction with Newtonsoft's default settings and posts it as a UTF-8 JSON
    ''' body. The route segment after "roomcharge/" comes from GetAsyncMethodName. The integer in
    ''' the reply is returned, or 0 after any failure.
    ''' </summary>
    Public Async Function SaveCloudbedsTransaction(ByVal transaction As CloudbedsTransaction) As Task(Of Integer)
        Try
            Dim bodyString As String = Newtonsoft.Json.JsonConvert.SerializeObject(transaction)
            Dim content As New Net.Http.StringContent(bodyString, Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "roomcharge/" & GetAsyncMethodName(), content)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New IO.StreamReader(stream)
                    Using reader = New Newtonsoft.Json.JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ' Logging replaces rethrowing here, so a failed save is seen by the caller only as the
            ' 0 return value.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
