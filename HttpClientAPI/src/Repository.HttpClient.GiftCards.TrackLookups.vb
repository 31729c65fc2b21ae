' Wraps five GET lookups on the gift card endpoints at BaseAddress, all sharing the Repository's
' HttpClient and serializer. Each method builds a query string, requires a success status, and
' streams the JSON body into an Integer, GiftCard, Double or String. Any exception, whether from
' the network, the status check or the JSON parsing, is logged through ErrorLog.WriteErrorLog and
' turned into a fallback value instead of being rethrown.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json.Linq
Imports PosExtensionsStandard
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function GetGiftCardID(giftCardStripe As String) As Task(Of Integer)

        ' Nothing on an Integer is 0, so a failed lookup returns 0, the same value a server reply
        ' of 0 would give.
        Dim giftCardId As Integer = Nothing

        Try

            ' The stripe is URL encoded, so characters such as &, = or + do not change the query.
            Dim query As String = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            ' A Nothing stripe is sent as an empty value, so the request still goes out as
            ' "giftCardStripe=".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardID?" & query)

            ' A non-2xx reply such as 404 throws here and lands in the Catch, so the caller gets
            ' 0, not an error.
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)

                    Using json As JsonTextReader = New JsonTextReader(reader)
                        ' The body must be a bare JSON number; a reply of 42 yields 42.
                        giftCardId = serializer.Deserialize(Of Integer)(json)
                    End Using

                End Using
            End Using

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            ' Return Nothing in an Integer function returns 0.
            Return Nothing
        End Try

        Return giftCardId

    End Function

    Public Async Function GetGiftCardInfoByCardTrack(cardTrack As String, neverExpires As Boolean) As Task(Of GiftCard)

        Dim giftCardInfo As GiftCard = Nothing

        Try

            ' The track text is URL encoded, so an & inside it does not split the query.
            Dim query As String = "cardTrack=" & Uri.EscapeDataString(If(cardTrack, ""))
            ' The Boolean turns into "True" or "False", giving for example
            ' "cardTrack=abc&neverExpires=True".
            query = query & "&neverExpires=" & neverExpires
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardInfoByCardTrack?" & query)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)

                    Using json As JsonTextReader = New JsonTextReader(reader)
                        ' Nothing on any failure, so callers must null-check the GiftCard before
                        ' using it.
                        giftCardInfo = serializer.Deserialize(Of GiftCard)(json)
                    End Using

                End Using
            End Using

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

        Return giftCardInfo

    End Function

    Public Async Function GetGiftCardSalesTotalLocal(giftCardStripe As String) As Task(Of Double)

        ' Starts at 0.0; the failure path also yields 0.0, so a failed call looks like a card with
        ' no sales.
        Dim giftCardSalesTotal As Double = Nothing

        Try

            Dim query As String = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardSalesTotalLocal?" & query)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)

                    Using json As JsonTextReader = New JsonTextReader(reader)
                        giftCardSalesTotal = serializer.Deserialize(Of Double)(json)
                    End Using

                End Using
            End Using

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

        Return giftCardSalesTotal

    End Function

    Public Async Function GetGiftCardStartValueLocal(giftCardStripe As String) As Task(Of Double)

        ' Same pattern as the sales total: a failed request gives 0.0, the same as a zero start
        ' value.
        Dim giftCardStartValue As Double = Nothing

        Try

            Dim query As String = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardStartValueLocal?" & query)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)

                    Using json As JsonTextReader = New JsonTextReader(reader)
                        giftCardStartValue = serializer.Deserialize(Of Double)(json)
                    End Using

                End Using
            End Using

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

        Return giftCardStartValue

    End Function

    Public Async Function GetGiftCardTrackData(giftCardId As Integer) As Task(Of String)

        Dim giftCardTrackData As String = Nothing

        Try

            ' An Integer id is only digits, so it needs no escaping, for example "giftCardId=17".
            Dim query As String = "giftCardId=" & giftCardId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardTrackData?" & query)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)

                    Using json As JsonTextReader = New JsonTextReader(reader)
                        ' A JSON string body such as "abc" becomes abc.
                        giftCardTrackData = serializer.Deserialize(Of String)(json)
                    End Using

                End Using
            End Using

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this method returns the text "error", not Nothing, so callers must
            ' compare against that string to spot it.
            Return "error"
        End Try

        Return giftCardTrackData

    End Function


End Class
