' Sends a price adjustment for an Uber Eats order as a GET to BaseAddress plus "ubereats/" plus
' the name from GetAsyncMethodName, and returns the service's JSON string reply.
Imports System.Net.Http
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function UberEatsAdjustOrderPrice(orderId As String, amount As Double, taxRate As Double,
                                                   reasonCode As String, reasonDescription As String) As Task(Of String)

        Try

            ' Amount and tax rate use InvariantCulture, so 12.5 is sent as 12.5 in every locale.
            ' Only reasonDescription is escaped, and Nothing becomes an empty value.
            Dim getstring As String =
                "orderId=" & orderId &
                "&amount=" & amount.ToString(Globalization.CultureInfo.InvariantCulture) &
                "&taxRate=" & taxRate.ToString(Globalization.CultureInfo.InvariantCulture) &
                "&reasonCode=" & reasonCode &
                "&reasonDescription=" & Uri.EscapeDataString(If(reasonDescription, String.Empty))

            Using response = Await HttpClient.GetAsync(BaseAddress & "ubereats/" &
                                        GetAsyncMethodName() & "?" & getstring).ConfigureAwait(False)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                    Using sr = New IO.StreamReader(stream)

                        Using jsonTextReader = New JsonTextReader(sr)

                            Return serializer.Deserialize(Of String)(jsonTextReader)

                        End Using

                    End Using
                End Using
            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

            ' Errors are returned, not thrown, as "error - " followed by the exception message.
            Return "error - " & ex.Message

        End Try

    End Function

End Class
