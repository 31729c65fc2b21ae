' Requests three kinds of summary lists (end-of-day log, user access log and hotel posting) from
' the server's summarylists routes. Each method packs its arguments into a SummaryListDTO, posts
' it as UTF-8 JSON, requires a success status, and streams the JSON reply through the class's
' shared serializer into its result type. All three share the class's HttpClient and BaseAddress
' and follow the same path. Any exception is written to the error log and turned into a Nothing
' result.
Imports System.Net.Http
Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports LormeTia

Partial Public Class Repository

    Public Async Function EndOfDayLogSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, Filters As String, RowCount As Integer) As Threading.Tasks.Task(Of EndOfDaySummaryData)
        Try
            ' Only these four fields are set here; VatTax keeps whatever default SummaryListDTO
            ' gives it.
            Dim DTO = New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay, .SummaryDates = SummaryDates, .Filters = Filters, .RowCount = RowCount}
            Dim json As String = JsonConvert.SerializeObject(DTO)
            Dim stringContent As StringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            ' The last URL segment is derived from the method's own name through
            ' GetAsyncMethodName, so a rename changes the endpoint called.
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}summarylists/{GetAsyncMethodName(NameOf(EndOfDayLogSummaryList))}", stringContent)

            ' A non-success status throws here, so error bodies are never deserialized; the Catch
            ' below logs the exception.
            response.EnsureSuccessStatusCode()

            ' Reading through a JsonTextReader deserializes straight from the stream without first
            ' loading the whole body into a string. Returning inside the Using blocks still
            ' disposes the reader, the StreamReader and the stream.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Dim summary As EndOfDaySummaryData = serializer.Deserialize(Of EndOfDaySummaryData)(jsonReader)
                        Return summary
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Unlike the credit card lookup, failure returns Nothing, so callers must check for it
            ' before use.
            Return Nothing
        End Try
    End Function

    Public Async Function UserAccessLogSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, Filters As String, RowCount As Integer) As Threading.Tasks.Task(Of UserAccessSummaryData)
        Try
            Dim DTO = New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay, .SummaryDates = SummaryDates, .Filters = Filters, .RowCount = RowCount}
            Dim json As String = JsonConvert.SerializeObject(DTO)
            Dim stringContent As StringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}summarylists/{GetAsyncMethodName(NameOf(UserAccessLogSummaryList))}", stringContent)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Dim summary As UserAccessSummaryData = serializer.Deserialize(Of UserAccessSummaryData)(jsonReader)
                        Return summary
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Async Function HotelPostingSummaryList(isCurrentBusinessDay As Boolean, summaryDates As SummaryDates, filters As String, rowCount As Integer, vatTax As Boolean) As Threading.Tasks.Task(Of HotelPostingSummaryData)
        Try
            ' This is the only one of the three requests that also sends the VatTax flag.
            Dim DTO = New SummaryListDTO With {.IsCurrentBusinessDay = isCurrentBusinessDay, .SummaryDates = summaryDates, .Filters = filters, .RowCount = rowCount, .VatTax = vatTax}
            Dim json As String = JsonConvert.SerializeObject(DTO)
            Dim stringContent As StringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}summarylists/{GetAsyncMethodName(NameOf(HotelPostingSummaryList))}", stringContent)

            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Dim summary As HotelPostingSummaryData = serializer.Deserialize(Of HotelPostingSummaryData)(jsonReader)
                        Return summary
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' As with the log summaries, Nothing signals that the request or the deserialization
            ' failed.
            Return Nothing
        End Try
    End Function

End Class
