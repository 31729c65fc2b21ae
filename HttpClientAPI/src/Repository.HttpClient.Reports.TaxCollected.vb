' Fetches three tax-collected reports, by month, by calendar week and by business day, by sending
' caller-supplied SQL text to a reports endpoint and reading back a JSON array of typed rows. The
' three methods share the class's HttpClient, BaseAddress and serializer and follow the same
' steps, differing only in the route and the row type. When a call fails, the exception is logged
' under the report's name and an empty list comes back, just as it would for a report with no
' rows.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks

Imports LormeTia
Imports Newtonsoft.Json

Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function TaxCollectedByMonthReport(sql As String) As Task(Of IEnumerable(Of TaxCollectedByMonthReportInfo))
        Try
            ' SQL text holds spaces, quotes and "&", so it must be escaped to reach the server as
            ' a single sql value, and a null becomes an empty value.
            Dim params As String = "sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            ' The route segment comes from GetAsyncMethodName applied to this method's name, so
            ' the route depends on the method name.
            Using response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(TaxCollectedByMonthReport)) & "?" & params)
                ' A non-success status throws here, which sends the call to the Catch and its
                ' empty list.
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()

                    Using sr = New StreamReader(stream)

                        Using reader = New JsonTextReader(sr)
                            ' The nested Using blocks dispose the reader, StreamReader, stream and
                            ' response once the rows are deserialized.
                            Return serializer.Deserialize(Of IEnumerable(Of TaxCollectedByMonthReportInfo))(reader)

                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TaxCollectedByMonthReport")
            ' Callers can enumerate this result without a null check.
            Return New List(Of TaxCollectedByMonthReportInfo)
        Finally

        End Try
    End Function

    Public Async Function TaxCollectedByCalendarWeekReport(sql As String) As Task(Of IEnumerable(Of TaxCollectedByCalendarWeekReportInfo))
        Try
            Dim params As String = "sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            ' This builds the URL as in the by-month report, with only the method name changed.
            Using response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(TaxCollectedByCalendarWeekReport)) & "?" & params)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()

                    Using sr = New StreamReader(stream)

                        Using reader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of TaxCollectedByCalendarWeekReportInfo))(reader)

                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TaxCollectedByCalendarWeekReport")
            ' A failure gives an empty list, the same as a week with no rows.
            Return New List(Of TaxCollectedByCalendarWeekReportInfo)
        Finally

        End Try
    End Function

    Public Async Function TaxCollectedByBusinessDayReport(sql As String) As Task(Of IEnumerable(Of TaxCollectedByBusinessDayReportInfo))
        Try
            Dim params As String = "sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            ' Renaming this method would change the route it calls.
            Using response = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(TaxCollectedByBusinessDayReport)) & "?" & params)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()

                    Using sr = New StreamReader(stream)

                        Using reader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of TaxCollectedByBusinessDayReportInfo))(reader)

                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TaxCollectedByBusinessDayReport")
            ' A logged failure returns an empty list here too.
            Return New List(Of TaxCollectedByBusinessDayReportInfo)
        Finally

        End Try
    End Function

End Class
