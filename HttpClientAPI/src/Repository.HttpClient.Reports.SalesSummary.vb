' Requests a sales subreport, tax summary totals and a back-office mini report from reports
' endpoints, building each query string step by step. Each reply is deserialized through the
' shared serializer. Every request disposes its response through a Using and rejects a non-success
' status before reading the body. On any exception, WriteErrorLog is called on the exception and a
' default object or empty list is returned, so callers get a usable value instead of an exception.
' Only the subreport takes its path from GetAsyncMethodName; the other two use fixed segments.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports LormeTia
Imports SharedExtensions
Imports System.Collections.Generic
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports SettingsHelpers.SettingsReader
Imports System.Runtime.CompilerServices
Imports SharedExtensions.Extensions
Partial Public Class Repository

    Public Async Function SalesSubreport(sql As String) As Task(Of IEnumerable(Of SalesSubreport))
        Try

            ' If(sql, String.Empty) turns Nothing into an empty string before escaping, so a null
            ' sql reaches the server as sql= instead of throwing locally.
            Dim getParams = $"sql={System.Uri.EscapeDataString(If(sql, String.Empty))}"


            ' The literal name passed to GetAsyncMethodName does not follow a rename of this
            ' function.
            Using httpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}reports/{GetAsyncMethodName("SalesSubreport")}?{getParams}")
                httpResponseMessage.EnsureSuccessStatusCode()
                Using stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(reader)
                            ' The subreport reply is a JSON array of rows, read fully before the
                            ' Usings close.
                            Return serializer.Deserialize(Of IEnumerable(Of SalesSubreport))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog()
            Return New List(Of SalesSubreport)
        End Try
    End Function

    ''' <summary>
    ''' The label texts travel as query values alongside the date range and the VAT flag.
    ''' </summary>
    Public Async Function TaxSummaryTotals(strStartDate As String, strEndDate As String, vatTax As Boolean, subtotalText As String, taxTotalText As String, gratuitiesText As String, surchargesText As String, deliveryChargesText As String, subtotalIncludingTaxText As String, subtotalWithoutTaxText As String) As Task(Of TaxSummaryTotalsInfo)
        Try

            ' Dates are inserted without escaping, so they must already be query-safe; a value
            ' containing & or # would split or cut off the query.
            Dim getParams = $"strStartDate={strStartDate}"
            getParams = $"{getParams}&strEndDate={strEndDate}"
            ' A Boolean interpolates as True or False, so the server receives vatTax=True rather
            ' than 1 or true.
            getParams = $"{getParams}&vatTax={vatTax}"
            ' Each label is null-coalesced and then escaped; for example Sub Total becomes
            ' Sub%20Total, and Nothing becomes an empty value.
            getParams = $"{getParams}&subtotalText={System.Uri.EscapeDataString(If(subtotalText, String.Empty))}"
            getParams = $"{getParams}&taxTotalText={System.Uri.EscapeDataString(If(taxTotalText, String.Empty))}"
            getParams = $"{getParams}&gratuitiesText={System.Uri.EscapeDataString(If(gratuitiesText, String.Empty))}"
            getParams = $"{getParams}&surchargesText={System.Uri.EscapeDataString(If(surchargesText, String.Empty))}"
            getParams = $"{getParams}&deliveryChargesText={System.Uri.EscapeDataString(If(deliveryChargesText, String.Empty))}"
            getParams = $"{getParams}&subtotalIncludingTaxText={System.Uri.EscapeDataString(If(subtotalIncludingTaxText, String.Empty))}"
            getParams = $"{getParams}&subtotalWithoutTaxText={System.Uri.EscapeDataString(If(subtotalWithoutTaxText, String.Empty))}"


            ' The path segment is fixed as TaxSummaryTotals, independent of GetAsyncMethodName.
            Using httpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}reports/TaxSummaryTotals?{getParams}")
                httpResponseMessage.EnsureSuccessStatusCode()
                Using stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(reader)
                            ' Here the reply is a single JSON object, not an array.
                            Return serializer.Deserialize(Of TaxSummaryTotalsInfo)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog()
            ' On failure this returns a new TaxSummaryTotalsInfo, so callers get an object holding
            ' that type's default values rather than Nothing.
            Return New TaxSummaryTotalsInfo
        End Try
    End Function

    ''' <summary>
    ''' Sends the report type and options for a mini report; no parameter is escaped, so string
    ''' arguments must already be query-safe.
    ''' </summary>
    Public Async Function MiniReportBackOffice(reportId As Enums.eMiniReportType,
                                               startDate As String,
                                               endDate As String,
                                               businessDateStartTime As String,
                                               vatTax As Boolean,
                                               managerReport As Boolean,
                                               includeGratuities As Boolean,
                                               includeDeliveryCharges As Boolean,
                                               includeSurcharges As Boolean) As Task(Of MiniReportInfo)

        Try

            ' CInt sends the enum's underlying number; a member with value 3 gives reportId=3. The
            ' service must use the same numbering, and renumbering enum members changes the report
            ' requested.
            Dim getParams = $"reportId={CInt(reportId)}"
            getParams = $"{getParams}&startDate={startDate}"
            getParams = $"{getParams}&endDate={endDate}"
            ' businessDateStartTime is inserted as given, like the dates, and a value such as
            ' 04:00 keeps its colon, which a query value allows.
            getParams = $"{getParams}&businessDateStartTime={businessDateStartTime}"
            getParams = $"{getParams}&vatTax={vatTax}"
            ' The option flags appear as True or False in the query, for example
            ' managerReport=False&includeGratuities=True.
            getParams = $"{getParams}&managerReport={managerReport}"
            getParams = $"{getParams}&includeGratuities={includeGratuities}"
            getParams = $"{getParams}&includeDeliveryCharges={includeDeliveryCharges}"
            getParams = $"{getParams}&includeSurcharges={includeSurcharges}"


            Using httpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}reports/MiniReportBackOffice?{getParams}")
                httpResponseMessage.EnsureSuccessStatusCode()
                Using stream = Await httpResponseMessage.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using jsonReader As New JsonTextReader(reader)
                            ' The body is read as one MiniReportInfo object.
                            Return serializer.Deserialize(Of MiniReportInfo)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ex.WriteErrorLog()
            ' On failure this returns a new MiniReportInfo rather than Nothing.
            Return New MiniReportInfo
        End Try
    End Function

End Class
