' Calls the gift card endpoints under BaseAddress: each method sends one request through the
' shared HttpClient and reads the body through the shared serializer as a single JSON integer. A
' non-success status makes EnsureSuccessStatusCode throw. Every exception is written to ErrorLog
' and turned into a fallback integer rather than rethrown, so callers must check the returned
' value.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports System.Web

Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers


Partial Public Class Repository


    ''' <summary>
    ''' Returns the server's integer. On any failure it logs and returns 1, unlike the other methods
    ''' here, which fall back to 0.
    ''' </summary>
    Public Async Function GetValidOrderTypeId() As Task(Of Integer)

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "giftcards/GetValidOrderTypeId")
            response.EnsureSuccessStatusCode()

            ' The body is deserialized straight from the stream, so the response is expected to be
            ' a bare JSON number such as 3.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jreader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Integer)(jreader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try

    End Function

    Public Async Function GiftCardAddValueAndReturnOrderId(cardTrack As String, userId As Integer, amount As Double) As Task(Of Integer)

        Try

            ' The query string is built by hand, and only the card track is URL-encoded; the other
            ' values are numbers.
            Dim command = "cardTrack=" & HttpUtility.UrlEncode(cardTrack)
            command += "&userId=" & userId
            ' InvariantCulture keeps a period as the decimal separator, so 12.5 is sent as "12.5"
            ' even where the current culture would write "12,5".
            command += "&amount=" & amount.ToString(System.Globalization.CultureInfo.InvariantCulture)
            command += "&posStationId=" & Utilities.MiscUtilities.GetPosStationId()

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "giftcards/GiftCardAddValueAndReturnOrderId?" & command)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jreader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Integer)(jreader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' 0 is the failure value for this method and the two that follow.
            Return 0
        End Try

    End Function

    Public Async Function SaveNewGiftCardAndReturnOrderId(giftCardInfo As GiftCard, amount As Double) As Task(Of Integer)

        Try

            ' The card details travel as a JSON body, together with the amount and station id, and
            ' are serialized with JsonConvert rather than the shared serializer.
            Dim input As String = JsonConvert.SerializeObject(New SaveNewGiftCardDTO With
            {
                .GiftCardInfo = giftCardInfo,
                .Amount = amount,
                .PosStationId = Utilities.MiscUtilities.GetPosStationId()
            })

            Dim stringContent As New StringContent(input, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "giftcards/SaveNewGiftCardAndReturnOrderId", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jreader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Integer)(jreader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Sends the stripe, user and customer ids as a query string; unlike the add-value call, no POS
    ''' station id is included.
    ''' </summary>
    Public Async Function SaveNewLoyaltyCard(giftCardStripe As String, userId As Integer, customerId As Integer) As Task(Of Integer)

        Try

            Dim command = "giftCardStripe=" & HttpUtility.UrlEncode(giftCardStripe)
            command += "&userId=" & userId
            command += "&customerId=" & customerId


            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "giftcards/SaveNewLoyaltyCard?" & command)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jreader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of Integer)(jreader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function


End Class
