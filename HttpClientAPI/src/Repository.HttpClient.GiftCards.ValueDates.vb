' Gift card operations that each send an HTTP GET to a "giftcards/" endpoint under BaseAddress, so
' BaseAddress must end with a slash. Each method escapes the card value into the query string and
' throws on a non-success status. It then streams the JSON body through the shared serializer into
' the result type. Any exception, whether from the network, the status code or bad JSON, is logged
' with the method's name and turned into a fixed fallback value instead of reaching the caller.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function EnableDisableGiftCard(cardTrack As String,
                                             isCurrentlyDisabled As Boolean) As Task(Of Boolean)
        Try
            Dim query As String = ""
            ' If() turns Nothing into an empty string, because Uri.EscapeDataString throws on
            ' null; for example "A B" becomes "cardTrack=A%20B".
            query = "cardTrack=" & Uri.EscapeDataString(If(cardTrack, ""))
            ' Concatenating a Boolean writes "True" or "False", so the full query reads like
            ' "cardTrack=A%20B&isCurrentlyDisabled=True".
            query = query & "&isCurrentlyDisabled=" & isCurrentlyDisabled
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/EnableDisableGiftCard?" & query)
                ' A non-2xx status throws here and lands in the Catch, so the caller gets False
                ' rather than an exception.
                response.EnsureSuccessStatusCode()
                ' The body is read as a stream and deserialized directly, without first building a
                ' whole string. The nested Using blocks dispose the reader, stream and response
                ' even when Return leaves early.
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New IO.StreamReader(stream)
                        Using rd As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(rd)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(EnableDisableGiftCard))
            ' False here looks the same as a server answer of false, so a caller cannot tell a
            ' failed request from a refused toggle.
            Return False
        End Try
    End Function

    Public Async Function GetGiftCardAddValueTotalLocal(giftCardStripe As String) As Task(Of Double)
        Try
            Dim query As String = ""
            query = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardAddValueTotalLocal?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New IO.StreamReader(stream)
                        Using rd As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Double)(rd)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetGiftCardAddValueTotalLocal))
            ' A returned 0 may mean a failure or a real zero total; only the error log tells them
            ' apart.
            Return 0
        End Try
    End Function

    Public Async Function GetGiftCardCurrentValueLocal(giftCardStripe As String) As Task(Of Double)
        Try
            Dim query As String = ""
            query = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))


            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardCurrentValueLocal?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New IO.StreamReader(stream)
                        Using rd As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Double)(rd)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetGiftCardCurrentValueLocal))
            ' As with the add-value total, 0 is both the failure value and a possible real
            ' balance.
            Return 0
        End Try
    End Function

    Public Async Function GetGiftCardDateExpires(giftCardStripe As String) As Task(Of String)
        Try
            Dim query As String = ""
            query = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardDateExpires?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New IO.StreamReader(stream)
                        Using rd As JsonReader = New JsonTextReader(sr)
                            ' The expiry date comes back in whatever text form the server sends,
                            ' and a JSON null yields Nothing.
                            Return serializer.Deserialize(Of String)(rd)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetGiftCardDateExpires))
            ' "error" is a sentinel string that callers must compare against before treating the
            ' result as a date.
            Return "error"
        End Try
    End Function

    Public Async Function GetGiftCardDateIssued(giftCardStripe As String) As Task(Of String)
        Try
            Dim query As String
            query = "giftCardStripe=" & Uri.EscapeDataString(If(giftCardStripe, ""))
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "giftcards/GetGiftCardDateIssued?" & query)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New IO.StreamReader(stream)
                        Using rd As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of String)(rd)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetGiftCardDateIssued))
            ' This uses the same "error" sentinel as GetGiftCardDateExpires, so both date lookups
            ' can be checked the same way.
            Return "error"
        End Try
    End Function

End Class
