' Calls a remote web API's manager and sevenshifts endpoints through the shared HttpClient and
' turns the JSON replies into typed results. Each method builds its URL from BaseAddress, sends a
' GET or a JSON POST, rejects non-success statuses, then streams the reply through a StreamReader
' and JsonTextReader into the shared serializer. Any exception is logged under the method's name
' and replaced by a per-method fallback (an empty list, Nothing, or a new EndOfDayInfo), so
' callers never see the exception but must handle the fallback their method returns. The methods
' share no state beyond the client, base address and serializer, and need no call order.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' On failure this returns an empty list rather than Nothing, so callers can enumerate the
    ''' result directly; a reply body of JSON null would still deserialize to Nothing.
    ''' </summary>
    Public Async Function SpecialEvents() As Task(Of IEnumerable(Of SpecialEvent))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "manager/SpecialEvents")
            ' Throws for any non-2xx status, which sends control to the Catch, so an error reply
            ' gets the fallback instead of being parsed as data.
            response.EnsureSuccessStatusCode()

            ' Reading the body as a stream avoids buffering it into a string first; returning from
            ' inside the nested Using blocks still disposes the JSON reader, the StreamReader and
            ' the stream.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()

                Using reader As New StreamReader(stream)

                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of SpecialEvent))(jsonReader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SpecialEvents))
            Return New List(Of SpecialEvent)
        End Try

    End Function


    ''' <summary>
    ''' All arguments are copied unchanged into one DTO and posted as the request body, so the
    ''' server receives exactly these values.
    ''' </summary>
    Public Async Function CashDrawerResetSummary(ByVal cashDrawerId As Integer, ByVal vatTax As Boolean, ByVal posStationText As String, ByVal startAmountText As String, ByVal drawerText As String, ByVal drawerReportText As String, ByVal drawerStartText As String, ByVal miniReportHeaderText As MiniReportHeaderText, ByVal posStationId As Integer, ByVal startAmount As Double, ByVal cashDrawerReportTransactions As Boolean, ByVal cashDrawerReportNonCashTransactions As Boolean, ByVal cashDrawerReportVoidedTransactions As Boolean) As Task(Of CashDrawerResetInfo)

        Try
            Dim json = JsonConvert.SerializeObject(New CashDrawerResetSummaryDTO With {
                                                   .CashDrawerId = cashDrawerId,
                                                   .VatTax = vatTax,
                                                   .PosStationText = posStationText,
                                                   .StartAmountText = startAmountText,
                                                   .DrawerText = drawerText,
                                                   .DrawerReportText = drawerReportText,
                                                   .DrawerStartText = drawerStartText,
                                                   .MiniReportHeaderText = miniReportHeaderText,
                                                   .PosStationId = posStationId,
                                                   .StartAmount = startAmount,
                                                   .CashDrawerReportTransactions = cashDrawerReportTransactions,
                                                   .CashDrawerReportNonCashTransactions = cashDrawerReportNonCashTransactions,
                                                   .CashDrawerReportVoidedTransactions = cashDrawerReportVoidedTransactions
                                               })

            ' The body is sent as UTF-8 with an application/json content type.
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "manager/CashDrawerResetSummary", content)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()

                Using reader As New StreamReader(stream)

                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of CashDrawerResetInfo)(jsonReader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(CashDrawerResetSummary))
            ' Unlike SpecialEvents, a failure here yields Nothing, so callers must null-check the
            ' result.
            Return Nothing
        End Try

    End Function

    Public Async Function GetSevenShiftsLog(ByVal startDate As Date, ByVal endDate As Date) As Task(Of IEnumerable(Of SevenShiftsLogInfo))
        Try
            ' Each Date is turned into text by the default string conversion under the current
            ' culture and is not URL-encoded, so the query carries whatever format that culture
            ' produces.
            Dim parms As String = "startDate=" & startDate
            parms &= "&endDate=" & endDate
            ' The route segment after "sevenshifts/" is whatever GetAsyncMethodName() returns at
            ' this call, not a fixed string.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"sevenshifts/{GetAsyncMethodName()}?" & parms)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()

                Using reader As New StreamReader(stream)

                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of SevenShiftsLogInfo))(jsonReader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetSevenShiftsLog))
            ' Nothing on failure, so callers cannot tell an error from a null reply.
            Return Nothing
        End Try
    End Function

    Public Async Function EndOfDay(params As CreateEndOfDayReportParamsDTO) As Task(Of EndOfDayInfo)

        Try
            ' The caller's DTO is serialized with JsonConvert's settings, not with the shared
            ' serializer used to read replies.
            Dim json = JsonConvert.SerializeObject(params)

            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "manager/EndOfDay", content)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()

                Using reader As New StreamReader(stream)

                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of EndOfDayInfo)(jsonReader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(EndOfDay))
            ' A failure returns a fresh EndOfDayInfo holding default values, so it looks like a
            ' report rather than a missing result.
            Return New EndOfDayInfo
        End Try

    End Function

End Class
