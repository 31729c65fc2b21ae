' Loads rows for the tax-collected reports, grouped by month, calendar week or business day, and
' loads the time-sheet breaks for one time sheet. Each tax method opens a connection with the
' shared connection string and runs the SQL text it is given. It then maps each result row to one
' info object by column name, so the query must alias its columns to match. The three tax methods
' differ only in the period column they read. Every method logs any exception under its own name
' and returns Nothing instead of rethrowing.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.Entity
Imports PosExtensions.Common


Partial Public Class StandardReports

#Region "Time Clock"

    ''' <summary>
    ''' The list is built with ToListAsync and awaited inside the Using, so the rows are read before
    ''' the context is disposed. When no break matches, the result is an empty list, not Nothing.
    ''' </summary>
    Private Shared Async Function TimeSheetBreaks(timeSheetId As Integer) As Task(Of List(Of TimeSheetBreak))
        Try
            Using db As New AppDBContext
                Return Await db.TimeSheetBreaks _
                    .Where(Function(x) x.TimeSheetId = timeSheetId) _
                    .ToListAsync

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TimeSheetBreaks")
            ' Callers must check for Nothing, which here means a failure rather than a time sheet
            ' with no breaks.
            Return Nothing
        End Try
    End Function

#End Region

#Region "Taxes"

    ''' <summary>
    ''' Expects one row per year and month. The rows keep the order the SQL returns, because nothing
    ''' here sorts them.
    ''' </summary>
    Public Shared Async Function TaxCollectedByMonthReport(sql As String) _
    As Task(Of IEnumerable(Of TaxCollectedByMonthReportInfo))
        Try
            Dim returnValue As New List(Of TaxCollectedByMonthReportInfo)
            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString)
                conn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, conn)
                ' Only the reader call is awaited; conn.Open above is synchronous and blocks the
                ' calling thread while the connection opens.
                Using reader = Await cmd.ExecuteReaderAsync
                    Do While Await reader.ReadAsync
                        Dim info As New TaxCollectedByMonthReportInfo
                        ' Each column is read by name. If a column is missing from the result, the
                        ' indexer throws, the Catch runs and the whole report comes back as
                        ' Nothing. The 0 is the fallback value handed to DbHelpers.
                        info.SumTax1 = DbHelpers.DoubleOrDefault(reader("SumTax1"), 0)
                        info.SumTax2 = DbHelpers.DoubleOrDefault(reader("SumTax2"), 0)
                        info.SumTax3 = DbHelpers.DoubleOrDefault(reader("SumTax3"), 0)
                        info.SumSubtotal = DbHelpers.DoubleOrDefault(reader("SumSubtotal"), 0)
                        info.GratuitiesTotal = DbHelpers.DoubleOrDefault(reader("GratuitiesTotal"), 0)
                        info.SurchargeTotal = DbHelpers.DoubleOrDefault(reader("SurchargeTotal"), 0)
                        info.DiscountTotal = DbHelpers.DoubleOrDefault(reader("DiscountTotal"), 0)
                        ' Year and month are read as integers. A row that falls back on both would
                        ' show as TaxYear 0 and TaxMonth 0.
                        info.TaxYear = DbHelpers.IntOrDefault(reader("TaxYear"), 0)
                        info.TaxMonth = DbHelpers.IntOrDefault(reader("TaxMonth"), 0)
                        returnValue.Add(info)
                    Loop
                    ' The enclosing Using blocks also dispose the reader and connection on exit,
                    ' including when ReadAsync throws partway through.
                    cmd.Dispose()
                    reader.Close()
                    conn.Close()
                    conn.Dispose()
                End Using
            End Using
            ' A query that matches nothing yields an empty list, so an empty report and a failed
            ' one can be told apart.
            Return returnValue
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TaxCollectedByMonthReport")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as the monthly report, except that the period is TaxWeek. How weeks are
    ''' numbered is decided entirely by the caller's SQL.
    ''' </summary>
    Public Shared Async Function TaxCollectedByCalendarWeekReport(sql As String) _
    As Task(Of IEnumerable(Of TaxCollectedByCalendarWeekReportInfo))
        Try
            Dim returnValue As New List(Of TaxCollectedByCalendarWeekReportInfo)
            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString)
                conn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, conn)
                Using reader = Await cmd.ExecuteReaderAsync
                    Do While Await reader.ReadAsync
                        Dim info As New TaxCollectedByCalendarWeekReportInfo
                        info.SumTax1 = DbHelpers.DoubleOrDefault(reader("SumTax1"), 0)
                        info.SumTax2 = DbHelpers.DoubleOrDefault(reader("SumTax2"), 0)
                        info.SumTax3 = DbHelpers.DoubleOrDefault(reader("SumTax3"), 0)
                        info.SumSubtotal = DbHelpers.DoubleOrDefault(reader("SumSubtotal"), 0)
                        info.GratuitiesTotal = DbHelpers.DoubleOrDefault(reader("GratuitiesTotal"), 0)
                        info.SurchargeTotal = DbHelpers.DoubleOrDefault(reader("SurchargeTotal"), 0)
                        info.DiscountTotal = DbHelpers.DoubleOrDefault(reader("DiscountTotal"), 0)
                        info.TaxYear = DbHelpers.IntOrDefault(reader("TaxYear"), 0)
                        info.TaxWeek = DbHelpers.IntOrDefault(reader("TaxWeek"), 0)
                        returnValue.Add(info)
                    Loop
                    cmd.Dispose()
                    reader.Close()
                    conn.Close()
                    conn.Dispose()
                End Using
            End Using
            Return returnValue
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TaxCollectedByCalendarWeekReport")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Business-day version of the same mapping. Only the period column differs.
    ''' </summary>
    Public Shared Async Function TaxCollectedByBusinessDayReport(sql As String) _
    As Task(Of IEnumerable(Of TaxCollectedByBusinessDayReportInfo))
        Try
            Dim returnValue As New List(Of TaxCollectedByBusinessDayReportInfo)
            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString)
                conn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, conn)
                Using reader = Await cmd.ExecuteReaderAsync
                    Do While Await reader.ReadAsync
                        Dim info As New TaxCollectedByBusinessDayReportInfo
                        info.SumTax1 = DbHelpers.DoubleOrDefault(reader("SumTax1"), 0)
                        info.SumTax2 = DbHelpers.DoubleOrDefault(reader("SumTax2"), 0)
                        info.SumTax3 = DbHelpers.DoubleOrDefault(reader("SumTax3"), 0)
                        info.SumSubtotal = DbHelpers.DoubleOrDefault(reader("SumSubtotal"), 0)
                        info.GratuitiesTotal = DbHelpers.DoubleOrDefault(reader("GratuitiesTotal"), 0)
                        info.SurchargeTotal = DbHelpers.DoubleOrDefault(reader("SurchargeTotal"), 0)
                        info.DiscountTotal = DbHelpers.DoubleOrDefault(reader("DiscountTotal"), 0)
                        info.TaxYear = DbHelpers.IntOrDefault(reader("TaxYear"), 0)
                        ' TaxDay is read as a string with an empty-string fallback, so the day's
                        ' format is whatever the SQL produces.
                        info.TaxDay = DbHelpers.StringOrDefault(reader("TaxDay"), "")
                        returnValue.Add(info)
                    Loop
                    cmd.Dispose()
                    reader.Close()
                    conn.Close()
                    conn.Dispose()
                End Using
            End Using
            Return returnValue
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TaxCollectedByBusinessDayReport")
            ' Each method logs under its own name, so failures of the three reports can be told
            ' apart in the error log.
            Return Nothing
        End Try
    End Function
#End Region


End Class
