' Calls the gift card endpoints of a remote HTTP service and turns each JSON reply into a typed
' result. Each method builds its query string by hand, sends a GET to baseAddress plus a giftcards
' route through the class-level HttpClient, and streams the body through the class-level
' serializer. Any exception, whether from the network, a non-success status or parsing, is logged
' under the method's name and replaced by a fallback value, so callers must check results rather
' than catch exceptions.
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions
Partial Public Class Repository


    Public Async Function GetGiftCard(trackData As String) As Task(Of GiftCard)


        Try

            Dim query As String = ""
            ' UrlEncode keeps characters such as '&', '=' or spaces in the track data from
            ' breaking the query into extra parameters.
            query = query & "trackData=" & System.Net.WebUtility.UrlEncode(trackData)

            ' EnsureSuccessStatusCode throws on any non-2xx status, which sends control to the
            ' Catch below instead of deserializing an error body.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(baseAddress & "giftcards/GetGiftCard?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()


                    Using sr As New IO.StreamReader(stream)
                        Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                            ' The body is deserialized straight from the stream without first
                            ' being read into a string; a JSON null body yields Nothing.
                            Dim result As GiftCard = serializer.Deserialize(Of GiftCard)(reader)
                            Return result
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetGiftCard")
            ' Nothing is the failure signal here, so a caller sees the same result for a request
            ' error as for a JSON null reply.
            Return Nothing
        End Try

    End Function


    Public Async Function SaveGiftCardTransaction(giftCardStripe As String, orderId As Integer, cashierId As Integer, saleAmount As Double) As Task(Of Integer)

        Try


            Dim query As String = ""
            query = query & "giftCardStripe=" & System.Net.WebUtility.UrlEncode(giftCardStripe)
            query = query & "&orderId=" & orderId
            query = query & "&cashierId=" & cashierId
            ' InvariantCulture keeps '.' as the decimal separator, so 12.5 is sent as "12.5" even
            ' on a machine whose culture would write "12,5".
            query = query & "&saleAmount=" & saleAmount.ToString(Globalization.CultureInfo.InvariantCulture)

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(baseAddress & "giftcards/SaveGiftCardTransaction?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()


                    Using sr As New IO.StreamReader(stream)
                        Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                            Dim result As Integer = serializer.Deserialize(Of Integer)(reader)
                            Return result
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveGiftCardTransaction")
            ' The fallback 0 is indistinguishable from a reply of 0, so callers treat 0 as no
            ' saved transaction.
            Return 0
        End Try

    End Function

    Public Async Function GiftCardStatusReport(giftCardStripe As String, giftCardsNeverExpire As Boolean) As Task(Of String)


        Try

            Dim query As String = ""
            query = query & "giftCardStripe=" & System.Net.WebUtility.UrlEncode(giftCardStripe)
            ' Concatenating a Boolean in Visual Basic produces "True" or "False" in the query.
            query = query & "&giftCardsNeverExpire=" & giftCardsNeverExpire

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(baseAddress & "giftcards/GiftCardStatusReport?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()


                    Using sr As New IO.StreamReader(stream)
                        Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                            Dim result As String = serializer.Deserialize(Of String)(reader)
                            Return result
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GiftCardStatusReport")
            ' The literal "error" marks failure; it can only be told apart from report text if the
            ' service never returns that exact string.
            Return "error"
        End Try

    End Function

    Public Async Function VoidGiftCardTransaction(transactionId As Integer, orderId As Integer, amount As Double,
                                                  vatTax As Boolean, autoSettleFractionalBalance As Boolean,
                                                  autoSettleOrdersWithNoTransactions As Boolean) As Task(Of Boolean)

        Try

            Dim query As String = ""
            query = query & "transactionId=" & transactionId
            query = query & "&orderId=" & orderId
            ' The amount is also formatted with InvariantCulture so the decimal separator matches
            ' what SaveGiftCardTransaction sends.
            query = query & "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture)
            query = query & "&vatTax=" & vatTax
            query = query & "&autoSettleFractionalBalance=" & autoSettleFractionalBalance
            query = query & "&autoSettleOrdersWithNoTransactions=" & autoSettleOrdersWithNoTransactions

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(baseAddress & "giftcards/VoidGiftCardTransaction?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()


                    Using sr As New IO.StreamReader(stream)
                        Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                            Dim result As Boolean = serializer.Deserialize(Of Boolean)(reader)
                            Return result
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "VoidGiftCardTransaction")
            ' False is returned both when the service answers false and when the call fails, so
            ' callers cannot tell the two apart.
            Return False
        End Try

    End Function

End Class
