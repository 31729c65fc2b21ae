' Fetches summary lists and credit card slip settings from a remote HTTP service for the
' Repository class. Each summary method wraps its arguments in a SummaryListDTO and serializes it
' to JSON. It posts that JSON to a "summarylists/" route whose last segment is GetAsyncMethodName
' applied to the method's own name, then reads the JSON reply through the shared serializer into a
' typed result. The settings method sends a GET to a fixed route instead. Every failure is written
' to ErrorLog and turned into a fallback value rather than thrown.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function CreditCardTransactionsSummaryList(isCurrentBusinessDay As Boolean, summaryDates As SummaryDates,
                                                            filters As String, rowCount As Integer) As Task(Of CreditCardTransactionsSummaryData)
        Try
            ' VatTax is not set here, so it carries whatever default SummaryListDTO gives it. Only
            ' the deliveries and bar tabs calls pass it in.
            Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(New SummaryListDTO With {.IsCurrentBusinessDay = isCurrentBusinessDay,
                                                                                             .SummaryDates = summaryDates,
                                                                                             .Filters = filters,
                                                                                             .RowCount = rowCount})
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            ' The URL is built by plain concatenation, so BaseAddress needs a trailing slash.
            ' Because the name comes from NameOf, renaming this method changes the endpoint it
            ' calls.
            Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName(NameOf(CreditCardTransactionsSummaryList)), content)

            ' A non-success status throws here, and the Catch below turns that into a logged
            ' Nothing, so callers must check for Nothing.
            responseMessage.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the JSON reader, the StreamReader and the stream in
            ' reverse order, even though Return leaves from inside them.
            Using stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        ' A reply whose body is the JSON literal null also yields Nothing, so
                        ' Nothing alone does not separate a failed call from an empty answer.
                        Return serializer.Deserialize(Of CreditCardTransactionsSummaryData)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' This catches serialization and deserialization errors as well as HTTP ones, and logs
            ' them under the method name.
            ErrorLog.WriteErrorLog(ex, NameOf(CreditCardTransactionsSummaryList))
            Return Nothing
        End Try
    End Function

    Public Async Function DeliveriesSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, Filters As String,
                                                RowCount As Integer, VatTax As Boolean) As Task(Of DeliveriesSummaryData)
        Try
            ' Same request shape as the credit card list, except VatTax is taken from the caller.
            Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay,
                                                                                             .SummaryDates = SummaryDates,
                                                                                             .VatTax = VatTax,
                                                                                             .Filters = Filters,
                                                                                             .RowCount = RowCount})
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName(NameOf(DeliveriesSummaryList)), content)

            responseMessage.EnsureSuccessStatusCode()

            Using stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of DeliveriesSummaryData)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(DeliveriesSummaryList))
            Return Nothing
        End Try
    End Function

    Public Async Function GetCreditCardSignatureSlipSettings() As Task(Of CreditCardSignatureSlipSettings)
        Try
            ' The route is a fixed string rather than NameOf, so renaming this method does not
            ' change the endpoint.
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress & "creditcards/GetCreditCardSignatureSlipSettings")

            responseMessage.EnsureSuccessStatusCode()
            Using stream = Await responseMessage.Content.ReadAsStreamAsync
                ' Both readers are declared in one Using statement and disposed in reverse order
                ' of declaration.
                Using sr = New StreamReader(stream), jsonTextReader = New JsonTextReader(sr)
                    Return serializer.Deserialize(Of CreditCardSignatureSlipSettings)(jsonTextReader)
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetCreditCardSignatureSlipSettings))
            ' Unlike the summary lists, failure returns a newly constructed settings object, so
            ' callers get its default values instead of Nothing.
            Return New CreditCardSignatureSlipSettings
        End Try
    End Function

    Public Async Function BarTabsSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, Filters As String,
                                             RowCount As Integer, VatTax As Boolean) As Task(Of BarTabsSummaryData)
        Try
            Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay,
                                                                                             .SummaryDates = SummaryDates,
                                                                                             .VatTax = VatTax,
                                                                                             .Filters = Filters,
                                                                                             .RowCount = RowCount})
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            ' The endpoint is "summarylists/" followed by whatever GetAsyncMethodName returns for
            ' the name BarTabsSummaryList.
            Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName(NameOf(BarTabsSummaryList)), content)

            responseMessage.EnsureSuccessStatusCode()

            Using stream = Await responseMessage.Content.ReadAsStreamAsync
                Using sr = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of BarTabsSummaryData)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(BarTabsSummaryList))
            ' As with the other summary lists, callers receive Nothing on any error and must
            ' handle it before using the result.
            Return Nothing
        End Try
    End Function

End Class
