' Fetches four cash-movement summary lists from a web service for the Repository class. Each
' method packs the same request values, plus a driver flag for employee deposits, into a
' SummaryListDTO. It posts them as UTF-8 JSON to a route under summarylists/ and streams the reply
' through the shared serializer into its typed result. Any failure is written to ErrorLog and
' becomes Nothing, whether it is a network error, a non-success status or bad JSON, so callers
' must test for Nothing rather than catch exceptions.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports System.IO
Imports System.Runtime.CompilerServices
Imports LormeTia.Enumerations
Imports SettingsHelpers
Imports LormeTia.ParameterObjects
Imports LormeTia.DTO
Imports LormeTia.Entities


Partial Public Class Repository

    ''' <summary>
    ''' Returns the cash drops data, or Nothing if the call or parsing failed; an empty response
    ''' body also leaves Data as Nothing.
    ''' </summary>
    Public Async Function CashDropsSummaryList(IsCurrentBusinessDay As Boolean,
                                         SummaryDates As SummaryDates, Filters As String, RowCount As Integer) As Task(Of CashDropsSummaryData)

        Try

            'Output parameter
            Dim Data As CashDropsSummaryData = Nothing

            ' IsDriver is left at its default here; only EmployeeDepositsSummaryList sets it.
            Dim Dto As New SummaryListDTO
            Dto.IsCurrentBusinessDay = IsCurrentBusinessDay
            Dto.Filters = Filters
            Dto.SummaryDates = SummaryDates
            Dto.RowCount = RowCount

            Dim json As String = JsonConvert.SerializeObject(Dto)
            Dim Content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            ' BaseAddress is joined by plain concatenation, so it must already end with a slash
            ' for the path to read base/summarylists/route; the last segment comes from
            ' GetAsyncMethodName.
            Dim uri As String = BaseAddress & "summarylists/" & GetAsyncMethodName()

            Dim Response As HttpResponseMessage = Await Me.HttpClient.PostAsync(uri, Content)
            ' A non-2xx status throws here and lands in the Catch below, so a server error and a
            ' lost connection look the same to the caller.
            Response.EnsureSuccessStatusCode()

            ' The body is read as a stream into the JsonTextReader instead of being buffered as a
            ' string; the Using block disposes the reader, stream reader and stream together.
            Using s As Stream = Await Response.Content.ReadAsStreamAsync,
                  sr As New StreamReader(s),
                  jr As New JsonTextReader(sr)

                ' serializer is a Repository field shared by every method in this file, so its
                ' settings govern all four result types.
                Data = serializer.Deserialize(Of CashDropsSummaryData)(jr)

            End Using

            Return Data

        Catch ex As Exception
            ' Errors are logged and swallowed instead of rethrown.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same request pattern as CashDropsSummaryList, yielding PayoutsSummaryData.
    ''' </summary>
    Public Async Function CashPayoutsSummaryList(IsCurrentBusinessDay As Boolean,
                                         SummaryDates As SummaryDates, Filters As String, RowCount As Integer) As Task(Of PayoutsSummaryData)

        Try

            'Output parameter
            Dim Data As PayoutsSummaryData = Nothing

            Dim Dto As New SummaryListDTO
            Dto.IsCurrentBusinessDay = IsCurrentBusinessDay
            Dto.Filters = Filters
            Dto.SummaryDates = SummaryDates
            Dto.RowCount = RowCount

            Dim json As String = JsonConvert.SerializeObject(Dto)
            Dim Content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim uri As String = BaseAddress & "summarylists/" & GetAsyncMethodName()

            Dim Response As HttpResponseMessage = Await Me.HttpClient.PostAsync(uri, Content)
            Response.EnsureSuccessStatusCode()

            Using s As Stream = Await Response.Content.ReadAsStreamAsync,
                  sr As New StreamReader(s),
                  jr As New JsonTextReader(sr)

                Data = serializer.Deserialize(Of PayoutsSummaryData)(jr)

            End Using

            Return Data

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Async Function EmployeeDepositsSummaryList(IsCurrentBusinessDay As Boolean,
                                         SummaryDates As SummaryDates, Filters As String, RowCount As Integer,
                                                      IsDriver As Boolean) As Task(Of EmployeeBankDepositsSummaryData)

        Try

            'Output parameter
            Dim Data As EmployeeBankDepositsSummaryData = Nothing

            Dim Dto As New SummaryListDTO
            Dto.IsCurrentBusinessDay = IsCurrentBusinessDay
            Dto.Filters = Filters
            Dto.SummaryDates = SummaryDates
            Dto.RowCount = RowCount
            ' The extra flag is the only difference from the other three requests.
            Dto.IsDriver = IsDriver

            Dim json As String = JsonConvert.SerializeObject(Dto)
            Dim Content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim uri As String = BaseAddress & "summarylists/" & GetAsyncMethodName()

            Dim Response As HttpResponseMessage = Await Me.HttpClient.PostAsync(uri, Content)
            Response.EnsureSuccessStatusCode()

            Using s As Stream = Await Response.Content.ReadAsStreamAsync,
                  sr As New StreamReader(s),
                  jr As New JsonTextReader(sr)

                Data = serializer.Deserialize(Of EmployeeBankDepositsSummaryData)(jr)

            End Using

            Return Data

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same request pattern again, yielding EndShiftSummaryData.
    ''' </summary>
    Public Async Function EndShiftLogSummaryList(IsCurrentBusinessDay As Boolean,
                                         SummaryDates As SummaryDates, Filters As String, RowCount As Integer) As Task(Of EndShiftSummaryData)

        Try

            'Output parameter
            Dim Data As EndShiftSummaryData = Nothing

            Dim Dto As New SummaryListDTO
            Dto.IsCurrentBusinessDay = IsCurrentBusinessDay
            Dto.Filters = Filters
            Dto.SummaryDates = SummaryDates
            Dto.RowCount = RowCount

            Dim json As String = JsonConvert.SerializeObject(Dto)
            Dim Content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim uri As String = BaseAddress & "summarylists/" & GetAsyncMethodName()

            Dim Response As HttpResponseMessage = Await Me.HttpClient.PostAsync(uri, Content)
            Response.EnsureSuccessStatusCode()

            Using s As Stream = Await Response.Content.ReadAsStreamAsync,
                  sr As New StreamReader(s),
                  jr As New JsonTextReader(sr)

                Data = serializer.Deserialize(Of EndShiftSummaryData)(jr)

            End Using

            Return Data

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing here means either failure or an empty reply; the two cannot be told apart.
            Return Nothing
        End Try

    End Function

End Class
