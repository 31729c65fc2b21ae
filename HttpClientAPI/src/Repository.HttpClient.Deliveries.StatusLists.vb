' Fetches and updates delivery state through GET calls to a web API under the deliveries/ path,
' using the class's HttpClient, BaseAddress and serializer. Each method builds a query string,
' sends the request, rejects non-success responses and streams the JSON body straight into the
' result type. Any exception, whether network, HTTP status or JSON, is logged through
' WriteErrorLog and replaced by a fallback value, so no method throws to its caller.
Imports System.IO
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensionsStandard
Imports System.Threading.Tasks
Imports System.Net.Http

Partial Public Class Repository


#Region "Update Functions"

    ''' <summary>
    ''' The result is the server's JSON boolean, and False also stands for any failure, so a caller
    ''' cannot tell a refused update from a failed request.
    ''' </summary>
    Public Async Function UpdateDeliveryStatus(ByVal orderId As Integer, ByVal deliveryStatus As Integer) As Task(Of Boolean)
        Try

            ' Integers need no escaping, so orderId 42 and deliveryStatus 3 give
            ' "orderId=42&deliveryStatus=3".
            Dim parameters As String = "orderId=" & orderId
            parameters &= "&deliveryStatus=" & deliveryStatus

            ' The path is joined by plain concatenation, so BaseAddress must already end with a
            ' slash for the URL to be well formed.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/UpdateDeliveryStatus?" + parameters)
                ' A non-2xx status throws here and goes to the Catch, which turns it into False.
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' Returning inside the nested Using blocks still disposes the reader,
                            ' stream and response on the way out.
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Logging comes before the fallback so the original exception is kept even though the
            ' caller only sees False.
            WriteErrorLog(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same request and fallback pattern as UpdateDeliveryStatus, with only the order id sent.
    ''' </summary>
    Public Async Function UndoCheckInDelivery(ByVal orderId As Integer) As Task(Of Boolean)
        Try
            Dim parameters As String = "orderId=" & orderId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/UndoCheckInDelivery?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function


#End Region


#Region "Get Functions"

    Public Async Function UnsentDeliveriesList(ByVal vatTax As Boolean, ByVal deliveryAlertMinutes As Integer, ByVal dueText As String, ByVal orderText As String, ByVal hoursText As String, ByVal daysText As String, ByVal deliveryMapDistanceLimit As Integer) As Task(Of IEnumerable(Of OpenDelivery))
        Try
            ' VB turns a Boolean into "True" or "False" when concatenated, and that text is what
            ' the query string carries.
            Dim parameters As String = "vatTax=" & vatTax
            parameters &= "&deliveryAlertMinutes=" & deliveryAlertMinutes
            ' A Nothing string becomes empty, so the key is still sent with an empty value, and
            ' spaces are percent-encoded, so "Due in" becomes "Due%20in".
            parameters &= "&dueText=" & Uri.EscapeDataString(If(dueText, String.Empty))
            parameters &= "&orderText=" & Uri.EscapeDataString(If(orderText, String.Empty))
            parameters &= "&hoursText=" & Uri.EscapeDataString(If(hoursText, String.Empty))
            parameters &= "&daysText=" & Uri.EscapeDataString(If(daysText, String.Empty))
            parameters &= "&deliveryMapDistanceLimit=" & deliveryMapDistanceLimit
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/UnsentDeliveriesList?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' The body is deserialized straight from the response stream without
                            ' first being read into a string.
                            Return serializer.Deserialize(Of IEnumerable(Of OpenDelivery))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' An empty list on failure lets callers enumerate the result without a null check, but
            ' it looks the same as having no unsent deliveries.
            Return New List(Of OpenDelivery)
        End Try
    End Function

    ''' <summary>
    ''' Builds on the unsent list with driver, open or closed state and settle-button flags, all
    ''' sent as query parameters in the order shown.
    ''' </summary>
    Public Async Function CheckInDeliveriesList(ByVal vatTax As Boolean, ByVal deliveryAlertMinutes As Integer, ByVal driverID As Integer, ByVal isClosed As Boolean, ByVal balanceDueText As String, ByVal orderText As String, ByVal hoursText As String, ByVal daysText As String, ByVal deliveryMapDistanceLimit As Integer, ByVal deliveryCheckInSettleButton As Boolean, ByVal deliveryCheckInSettleCashButton As Boolean, ByVal openClosedButtonIsClosed As Boolean) As Task(Of IEnumerable(Of OpenDelivery))

        Try
            Dim parameters As String = "vatTax=" & vatTax
            parameters &= "&deliveryAlertMinutes=" & deliveryAlertMinutes
            parameters &= "&driverID=" & driverID
            parameters &= "&isClosed=" & isClosed
            ' Free-text labels are escaped like those in UnsentDeliveriesList, while the numbers
            ' and flags are appended as plain text.
            parameters &= "&balanceDueText=" & Uri.EscapeDataString(If(balanceDueText, String.Empty))
            parameters &= "&orderText=" & Uri.EscapeDataString(If(orderText, String.Empty))
            parameters &= "&hoursText=" & Uri.EscapeDataString(If(hoursText, String.Empty))
            parameters &= "&daysText=" & Uri.EscapeDataString(If(daysText, String.Empty))
            parameters &= "&deliveryMapDistanceLimit=" & deliveryMapDistanceLimit
            parameters &= "&deliveryCheckInSettleButton=" & deliveryCheckInSettleButton
            parameters &= "&deliveryCheckInSettleCashButton=" & deliveryCheckInSettleCashButton
            parameters &= "&openClosedButtonIsClosed=" & openClosedButtonIsClosed
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "deliveries/CheckInDeliveriesList?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of OpenDelivery))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Failures give an empty list here as well, so an error shows up as no deliveries to
            ' check in.
            WriteErrorLog(ex)
            Return New List(Of OpenDelivery)
        End Try
    End Function
#End Region


End Class
