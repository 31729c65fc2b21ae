' Sends requests to the service's "reports/" routes and turns each JSON reply into report rows, a
' summary string or a success flag. Each method builds a query string or a JSON body, throws on a
' non-success status, and then deserializes the body with the shared serializer through a stream,
' StreamReader and JsonTextReader chain. Failures are logged and replaced by a fallback value, so
' callers never see an exception from these methods.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function InventoryDailyTotalsReport(queryDate As Date, businessDayStartTime As Date) As Task(Of IEnumerable(Of InventoryCountReportData))
        Try
            Dim data As String = ""
            ' Both dates become text through VB's string conversion under the current culture and
            ' are not URL-escaped, so the server must parse that same format.
            data = "queryDate=" & queryDate
            data += "&businessDayStartTime=" & businessDayStartTime
            ' Unlike the other methods here, the route is written out rather than built by
            ' GetAsyncMethodName. The response itself sits in a Using block, so it is disposed
            ' once reading ends.
            Using result As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "reports/InventoryDailyTotalsReport?" & data)
                result.EnsureSuccessStatusCode()
                Using responseStream As Stream = Await result.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(responseStream)
                        Using reader As New JsonTextReader(sr)
                            Return Me.serializer.Deserialize(Of IEnumerable(Of InventoryCountReportData))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryCountReportData)
        End Try
    End Function

    Public Async Function DeliveriesReport(sql As String) As Task(Of IEnumerable(Of DeliveriesReportInfo))
        Try
            Dim data As String = ""
            ' Escaping keeps characters such as & or = in the SQL text from splitting the query. A
            ' Nothing argument makes EscapeDataString throw, and the Catch turns that into an
            ' empty list.
            data = "sql=" & Uri.EscapeDataString(sql)
            Dim result As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "reports/" & GetAsyncMethodName("DeliveriesReport") & "?" & data)
            result.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await result.Content.ReadAsStreamAsync
                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of IEnumerable(Of DeliveriesReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of DeliveriesReportInfo)
        End Try
    End Function

    Public Async Function LoyaltyCardSummaryReport(ByVal loyaltyCardId As Integer, ByVal loyaltyCardStripe As String, ByVal splitEvenCount As Double) As Task(Of String)
        Try
            Dim data As String = ""
            data = "loyaltyCardId=" & loyaltyCardId
            ' The stripe text goes into the query unescaped.
            data += "&loyaltyCardStripe=" & loyaltyCardStripe
            ' Invariant culture fixes the decimal point, so 2.5 is sent as "2.5" whatever the
            ' local separator.
            data += "&splitEvenCount=" & splitEvenCount.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim result As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "reports/" & GetAsyncMethodName("LoyaltyCardSummaryReport") & "?" & data)
            result.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await result.Content.ReadAsStreamAsync
                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for this literal text to tell a failed call from a real summary.
            Return "error"
        End Try
    End Function

    Public Async Function UpdateEndOfDayReport(ByVal endOfDayReport As EndOfDayReport) As Task(Of Boolean)
        Try
            ' JsonConvert with default settings builds the request body, not the shared serializer
            ' that reads replies.
            Dim json = JsonConvert.SerializeObject(endOfDayReport)
            Dim stringContent As New StringContent(json,
                                                   Encoding.UTF8,
                                                   "application/json")
            Dim result As HttpResponseMessage = Await Me.HttpClient.PostAsync(Me.BaseAddress & "reports/" & GetAsyncMethodName("UpdateEndOfDayReport"), stringContent)
            result.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await result.Content.ReadAsStreamAsync
                Using sr As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(sr)
                        Return Me.serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a server reply of false and any failed call.
            Return False
        End Try
    End Function
End Class
