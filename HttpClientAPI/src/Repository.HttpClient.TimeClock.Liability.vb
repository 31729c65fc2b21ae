' Wraps time-clock, liability-report and signature-slip endpoints of a web API for the rest of the
' program. Each method builds either a query string or a JSON body, then sends it through the
' HttpClient and BaseAddress that the partial class shares. A non-success status is turned into an
' exception, and the response body is streamed into the shared serializer. Any exception is logged
' under the method's name and replaced by a fallback value, so failures come back as ordinary
' return values. The methods share no state of their own, and no call order among them is needed.
Imports System.Globalization
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' The route segment after "timeclock/" comes from GetAsyncMethodName, while the two report
    ''' methods below use literal routes.
    ''' </summary>
    Public Async Function UserClockInDateTime(userId As Integer) As Task(Of Date)
        Try


            ' Integers need no escaping; userId 42 gives "userId=42".
            Dim paramString As String = "userId=" & userId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & paramString)
            ' A non-2xx answer, such as 404, throws here, so the Catch block and its fallback
            ' handle it like a network error.
            response.EnsureSuccessStatusCode()

            ' The body is read as a stream, not first copied into a string, and the three readers
            ' are disposed in reverse order when the block ends.
            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                ' The body must hold a JSON value convertible to Date; anything else throws and
                ' ends in the fallback.
                Return serializer.Deserialize(Of Date)(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UserClockInDateTime))
            ' The fallback is the current local time, which a caller cannot tell apart from a
            ' clock-in that has just happened.
            Return Now
        End Try

    End Function

    ''' <summary>
    ''' True when the user has an open shift on the time clock. A failure reads as not clocked in.
    ''' </summary>
    Public Async Function UserIsClockedIn(userId As Integer) As Task(Of Boolean)
        Try

            Dim paramString As String = "userId=" & userId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & paramString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UserIsClockedIn))
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Sends two overtime tiers, each as an hours and rate pair, for one time sheet.
    ''' </summary>
    Public Async Function UpdateTimeSheetLaborCost(timeSheetId As Integer, overtimeHours1 As Double, overtimeHoursRate1 As Double, overtimeHours2 As Double, overtimeHoursRate2 As Double) As Task(Of Boolean)
        Try


            Dim paramString As String = "timeSheetId=" & timeSheetId
            ' Doubles are turned into text with the invariant culture, so 1.5 is sent as "1.5",
            ' and the values are URL-encoded.
            paramString &= "&overtimeHours1=" & Uri.EscapeDataString(overtimeHours1.ToString(CultureInfo.InvariantCulture))
            ' EscapeDataString leaves digits, "." and "-" unchanged. For 1E+20, the text "1E+20"
            ' is sent as "1E%2B20", so the server does not read the "+" as a space.
            paramString &= "&overtimeHoursRate1=" & Uri.EscapeDataString(overtimeHoursRate1.ToString(CultureInfo.InvariantCulture))
            paramString &= "&overtimeHours2=" & Uri.EscapeDataString(overtimeHours2.ToString(CultureInfo.InvariantCulture))
            paramString &= "&overtimeHoursRate2=" & Uri.EscapeDataString(overtimeHoursRate2.ToString(CultureInfo.InvariantCulture))

            Dim response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & paramString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                ' False can mean either the server's answer or a caught failure.
                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UpdateTimeSheetLaborCost))
            Return False
        End Try

    End Function


    Public Async Function ServerLiabilityReport(userId As Integer) As Task(Of String)
        Try


            Dim paramString As String = "userId=" & userId

            ' The route here is a literal rather than one built from GetAsyncMethodName.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "timeclock/ServerLiabilityReport?" & paramString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                ' The report arrives as a JSON string token, and deserializing it removes the JSON
                ' quoting and escapes.
                Return serializer.Deserialize(Of String)(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ServerLiabilityReport))
            ' Callers detect failure by comparing the result with this literal text.
            Return "error"
        End Try

    End Function

    ''' <summary>
    ''' Uses the same request and fallback pattern as ServerLiabilityReport, on the driver route.
    ''' </summary>
    Public Async Function DriverLiabilityReport(userId As Integer) As Task(Of String)
        Try


            Dim paramString As String = "userId=" & userId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "timeclock/DriverLiabilityReport?" & paramString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of String)(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(DriverLiabilityReport))
            Return "error"
        End Try

    End Function

    Public Async Function PrintCreditCardSignatureSlip(orderId As Integer, reprint As Boolean, transactionId As Integer, creditCardSignatureSlipSettings As LormeTia.CreditCardSignatureSlipSettings, receiptPrinterSettings As LormeTia.ReceiptPrinterSettings, signatureSlipType As LormeTia.Enums.eSignatureSlipType, Optional isTablet As Boolean = False) As Task(Of IEnumerable(Of String))
        Try


            ' The request body is built with JsonConvert.SerializeObject, not the shared
            ' serializer instance; isTablet is False unless the caller passes it.
            Dim jsonString As String = JsonConvert.SerializeObject(New PrintCreditCardSignatureSlipDTO With {
                .OrderId = orderId,
                .Reprint = reprint,
                .TransactionId = transactionId,
                .CreditCardSignatureSlipSettings = creditCardSignatureSlipSettings,
                .ReceiptPrinterSettings = receiptPrinterSettings,
                .SignatureSlipType = signatureSlipType,
                .IsTablet = isTablet})

            ' The content type is set so the server parses the body as JSON.
            Dim content = New StringContent(jsonString, Encoding.UTF8, "application/json")

            ' This call posts to the creditcards route, not timeclock.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "creditcards/PrintCreditCardSignatureSlip", content)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
            streamReader = New StreamReader(stream),
            jsonTextReader = New JsonTextReader(streamReader)
                Return serializer.Deserialize(Of IEnumerable(Of String))(jsonTextReader)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(PrintCreditCardSignatureSlip))
            ' On failure the result is Nothing, not an empty sequence, so callers must check it
            ' before iterating.
            Return Nothing
        End Try

    End Function

End Class
