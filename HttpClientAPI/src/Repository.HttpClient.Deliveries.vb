' Wraps three delivery endpoints as async calls. Each builds a query string, sends a GET to
' BaseAddress plus "deliveries/" plus its own method name, and reads the JSON body through the
' shared serializer. Any failure, including a non-success status, is caught, logged and turned
' into a fallback (False or an empty list) instead of an exception. Callers therefore cannot tell
' a failed call from a genuine negative answer.
Imports System.Net.Http
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' The path segment is NameOf(DriverHasDeliveries), so renaming this method changes the URL it
    ''' calls.
    ''' </summary>
    Public Async Function DriverHasDeliveries(userId As Integer) As Task(Of Boolean)

        Try

            Dim getstring As String = "userId=" & userId
            Using response = Await HttpClient.GetAsync(BaseAddress & "deliveries/" &
                                        NameOf(DriverHasDeliveries) & "?" & getstring).ConfigureAwait(False)
                ' Throws on any non-2xx status, and the catch below then turns that into False.
                response.EnsureSuccessStatusCode()

                ' The body is deserialized straight from the response stream without first being
                ' read into a string. The nested Using blocks still dispose the reader, stream and
                ' response when Return leaves from inside them.
                Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                    Using sr = New IO.StreamReader(stream)

                        Using jsonTextReader = New JsonTextReader(sr)

                            Return serializer.Deserialize(Of Boolean)(jsonTextReader)

                        End Using

                    End Using
                End Using
            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

            Return False

        End Try

    End Function

    Public Async Function DriversList(clockedInDriversOnly As Boolean, driverPermissionId As Integer, vatTax As Boolean,
        outText As String, ordersThisTripText As String, ordersTodayText As String, averageOrderText As String,
            averageDurationText As String) As Task(Of IEnumerable(Of DriverInfo))

        Try

            ' Booleans are concatenated as True or False and integers as plain digits. Only the
            ' caption texts are URL-encoded, because they are free text that may contain spaces or
            ' ampersands.
            Dim getstring As String = "clockedInDriversOnly=" & clockedInDriversOnly
            getstring = getstring & "&driverPermissionId=" & driverPermissionId
            getstring = getstring & "&vatTax=" & vatTax
            getstring = getstring & "&OUTText=" & System.Net.WebUtility.UrlEncode(outText)
            getstring = getstring & "&ORDERSTHISTRIPText=" & System.Net.WebUtility.UrlEncode(ordersThisTripText)
            getstring = getstring & "&ORDERSTODAYText=" & System.Net.WebUtility.UrlEncode(ordersTodayText)
            getstring = getstring & "&AVERAGEORDERText=" & System.Net.WebUtility.UrlEncode(averageOrderText)
            getstring = getstring & "&AVERAGEDURATIONText=" & System.Net.WebUtility.UrlEncode(averageDurationText)
            Using response = Await HttpClient.GetAsync(BaseAddress & "deliveries/" &
                                        NameOf(DriversList) & "?" & getstring).ConfigureAwait(False)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                    Using sr = New IO.StreamReader(stream)

                        Using jsonTextReader = New JsonTextReader(sr)

                            Return serializer.Deserialize(Of IEnumerable(Of DriverInfo))(jsonTextReader)

                        End Using

                    End Using
                End Using
            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

            ' An empty list, not Nothing, so callers can enumerate the result on failure without a
            ' null check.
            Return New List(Of DriverInfo)

        End Try

    End Function

    Public Async Function CheckInAndSettleDeliveryCash(orderId As Integer,
                                                       userId As Integer, autoSettleFractionalBalance As Boolean,
        autoSettleOrdersWithNoTransactions As Boolean, vatTax As Boolean, cashDiscountRate As Double) As Task(Of Boolean)

        Try

            Dim getstring As String = "orderId=" & orderId
            getstring = getstring & "&userId=" & userId
            getstring = getstring & "&vatTax=" & vatTax
            getstring = getstring & "&autoSettleFractionalBalance=" & autoSettleFractionalBalance
            getstring = getstring & "&autoSettleOrdersWithNoTransactions=" & autoSettleOrdersWithNoTransactions
            ' The station id comes from MiscUtilities.GetPosStationId rather than from the
            ' caller's arguments.
            getstring = getstring & "&posStationId=" & MiscUtilities.GetPosStationId
            ' Uses InvariantCulture so the decimal separator is always a period; under a culture
            ' such as de-DE, 0.05 would otherwise be sent as 0,05.
            getstring = getstring & "&cashDiscountRate=" & cashDiscountRate.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Using response = Await HttpClient.GetAsync(BaseAddress & "deliveries/" &
                                        NameOf(CheckInAndSettleDeliveryCash) & "?" & getstring).ConfigureAwait(False)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                    Using sr = New IO.StreamReader(stream)

                        Using jsonTextReader = New JsonTextReader(sr)

                            Return serializer.Deserialize(Of Boolean)(jsonTextReader)

                        End Using

                    End Using
                End Using
            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

            Return False

        End Try

    End Function

End Class
