' Order-entry calls to the server, each sending a GET to an orderentry/ path under BaseAddress.
' Each call builds its query string by plain concatenation and requires a success status. It then
' streams the JSON body through the shared serializer into the return type. Any exception is
' logged and swallowed, and the caller gets a fallback: an empty list, False, or a new Ticket. No
' method calls another, so they can be used in any order.
Imports System.IO
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetAgeVerificationMethods() As Task(Of IEnumerable(Of AgeVerificationMethod))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/ageverificationmethods")
            response.EnsureSuccessStatusCode()

            ' The body is fed to JsonTextReader as a stream, not read into one string first.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of AgeVerificationMethod))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ex.WriteErrorLog(, , 23)
            ' An empty list also stands for a failed call, so callers can't tell it from a server
            ' that returned no methods.
            Return New List(Of AgeVerificationMethod)
        End Try
    End Function
    ''' <summary>
    ''' Sends an order's subtotal, total due and split count to the server and returns its Boolean
    ''' answer. The result is False on any failure.
    ''' </summary>
    Public Async Function SplitEvenRoundingErrorFix(ByVal orderId As Integer, ByVal subtotal As Double, ByVal totalDue As Double,
                                                    ByVal splitEvenOrderCount As Double) As Task(Of Boolean)
        Try
            ' Values go into the query unencoded, and a Double is turned to text with the invariant
            ' culture, so 12.5 is always sent as "12.5".
            Dim parameters As String = "orderId=" & orderId
            parameters &= "&subtotal=" & subtotal.ToString(System.Globalization.CultureInfo.InvariantCulture)
            parameters &= "&totalDue=" & totalDue.ToString(System.Globalization.CultureInfo.InvariantCulture)
            parameters &= "&splitEvenOrderCount=" & splitEvenOrderCount.ToString(System.Globalization.CultureInfo.InvariantCulture)

            ' The "?" joins the endpoint path to the query built above.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/SplitEvenRoundingErrorFix?" & parameters)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog(, , 49)
            Return False
        End Try
    End Function
    Public Async Function GetOrder(ByVal orderId As Integer) As Task(Of Ticket)
        Try
            ' Integer concatenation uses plain digits, so an orderId of 42 becomes "orderId=42".
            Dim parameters As String = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/getorder?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Ticket)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog(, , 69)
            ' On failure the caller gets a fresh default Ticket rather than Nothing.
            Return New Ticket
        End Try
    End Function
    Public Async Function GetOrderDetails(ByVal orderId As Integer, ByVal itemNameLength As Integer, Optional ByVal includeVoidedItems As Boolean = False, Optional ByVal AppThemeDark As String = "DarkSlateGray") As Task(Of IEnumerable(Of TicketDetail))
        Try
            Dim parameters As String = "orderid=" & orderId
            parameters &= "&itemnamelength=" & itemNameLength
            ' Concatenating a Boolean gives its text, "True" or "False".
            parameters &= "&includeVoidedItems=" & includeVoidedItems
            ' A raw "#" would start the URL fragment and drop it from the request. It is therefore
            ' swapped out, so "#2F4F4F" is sent as "qqq2F4F4F". The default "DarkSlateGray" passes
            ' through unchanged. A Nothing value throws here and ends in the empty-list fallback.
            parameters &= "&AppThemeDark=" & AppThemeDark.Replace("#", "qqq")
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/getorderdetails?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of TicketDetail))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog(, , 95)
            ' As with the other list calls, an empty list means either no details or a failed
            ' request.
            Return New List(Of TicketDetail)
        End Try
    End Function
End Class
