' Builds a plain-text weekly timecard for one user and totals the user's declared non-cash
' gratuity. TimeClockTimeCard reads two break settings and works out a week start date. For each
' weekday it opens its own connection, reads that day's TimeSheet rows, loads each shift's breaks
' and appends shift and break lines to one growing string. A net hours total closes the report.
' Both functions log any exception and return an empty or zero value instead of throwing.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports PosExtensions.Utilities.MiscUtilities
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString

Namespace TimeClock
    Partial Public Class TimeClock

#Region "Timecard Report"

        ''' <summary>
        ''' each individual must print their own timecard, daily shift and break times
        ''' </summary>
        ''' <returns></returns>
        Public Shared Async Function TimeClockTimeCard(businessWeekStartDay As Integer, miniReportHeaderText As MiniReportHeaderText, userId As Integer, userFullName As String, title As String, startDate As Date, endDate As Date) As Task(Of String)
            Try

                Dim totalHrs As Double = 0
                Dim blTimeClockBreaksEnabled As Boolean = Await GetBool("TimeClockBreaksEnabled", False)
                Dim blTimeClockDeductBreaks As Boolean = Await GetBool("TimeClockDeductBreaks", False)
                Dim data As String = MiniReportFormat.MiniReportHeader(miniReportHeaderText, userFullName, title) & Environment.NewLine

                ' The header note appears only when breaks are enabled and deducted. The deduction
                ' below checks only the deduct setting.
                If blTimeClockBreaksEnabled And blTimeClockDeductBreaks Then
                    Dim smsg As String = " " & Await _translations.TranStr(eScreenID.LangOnly, "Breaks are deducted from total hours") & Environment.NewLine
                    data = data & MiniReportFormat.CenterLineRpt(smsg, 40) & Environment.NewLine
                End If

                Dim weekStartDate As Date = startDate
                ' A Date left as Nothing is the minimum date value, so the year check catches it
                ' along with any other implausibly old start. Either case falls back to the start
                ' of the current business week.
                If startDate = Nothing OrElse DateDiff(DateInterval.Year, startDate, Now) > 100 Then
                    'get current week start date, for most recent timeclock info
                    weekStartDate = TimeClock.CurrentWeekStartDate(Now.ToShortDateString, businessWeekStartDay)
                End If
                ' A start a few days ahead of today is moved back seven days, so the report shows
                ' the week in progress.
                If weekStartDate.Date > Now.Date Then
                    'if start date in future, back week up to get current week data
                    weekStartDate = weekStartDate.AddDays(-7)
                End If

                ' loop through timesheet for the user, day by day starting Monday, shifts sorted by id
                For weekDayId = 2 To 8
                    'every shift of day of weekday
                    Dim Dr As SqlDataReader
                    Dim dayOfWeek As Integer = weekDayId
                    ' Passes 2 through 7 query those weekday numbers, and the final pass maps 8 to
                    ' 1. Day 1 is therefore listed last.
                    If dayOfWeek = 8 Then
                        dayOfWeek = 1
                    End If
                    ' Without an end date there is no upper bound, so every matching weekday from
                    ' the start date onward is included, not just one week.
                    Dim strSql As String = "Select * From TimeSheet Where ShiftStart >= @StartDate And UserId = @UserId And datepart(weekDay,ShiftStart) = "
                    strSql &= " @DayOfWeek"
                    If endDate <> Nothing Then
                        strSql &= " And ShiftStart < @EndDate"
                    End If
                    strSql &= " Order By TimeSheetId Asc"
                    Dim Cn As New SqlConnection(ConnString(False))
                    Cn.Open()
                    Dim Cm As New SqlCommand(strSql, Cn)
                    Cm.Parameters.AddWithValue("@StartDate", weekStartDate)
                    Cm.Parameters.AddWithValue("@UserId", userId)
                    Cm.Parameters.AddWithValue("@DayOfWeek", dayOfWeek)
                    If endDate <> Nothing Then
                        ' Adding a day to the date part makes the bound midnight after the end
                        ' date, so shifts at any time on the end date itself are included.
                        Cm.Parameters.AddWithValue("@EndDate", endDate.Date.AddDays(1))
                    End If
                    Dr = Await Cm.ExecuteReaderAsync()
                    While Await Dr.ReadAsync
                        ' Breaks are loaded before the open-shift check. Only breaks with an end
                        ' time count toward the deduction.
                        Dim breaks As List(Of TimeSheetBreak) = Await GetTimeSheetBreaks(DbHelpers.IntOrDefault(Dr("TimeSheetId"), 0))
                        Dim deductBreakMinutes As Integer = 0
                        'subtract break time from shift hour total
                        For Each pi As TimeSheetBreak In breaks
                            If pi.BreakEnd IsNot Nothing Then
                                deductBreakMinutes = deductBreakMinutes + CInt(DateDiff(DateInterval.Minute, Convert.ToDateTime(pi.BreakStart), Convert.ToDateTime(pi.BreakEnd)))
                            End If
                        Next
                        'Add line to report for the shift
                        If DbHelpers.IsDBNullStd(Dr("ShiftStart")) OrElse DbHelpers.IsDBNullStd(Dr("ShiftEnd")) Then
                            ' A shift missing its start or end is skipped entirely, adding no line
                            ' and no hours to the total.
                            Continue While
                        End If
                        Dim shiftHours As Double = CalculateShiftHours(Convert.ToDateTime(Dr("ShiftStart")), Convert.ToDateTime(Dr("ShiftEnd")))
                        Dim deductMinutes As Double
                        If blTimeClockDeductBreaks Then
                            ' Despite its name, deductMinutes holds hours rounded to two decimals.
                            ' For example, 50 break minutes become 0.83 and 45 become 0.75, and
                            ' that amount is subtracted from the shift.
                            deductMinutes = Convert.ToDouble(FormatNumber(deductBreakMinutes / 60.0, 2))
                            shiftHours -= deductMinutes
                        End If
                        data = data & "    " & IntToWeekDay(dayOfWeek, Convert.ToDateTime(Dr("ShiftStart"))) & " " & Format(Dr("ShiftStart"), "hh:mmtt") & " - " & Format(Dr("ShiftEnd"), "hh:mmtt") & " " & FormatNumber(shiftHours, 2) & " Hrs" & Environment.NewLine
                        'Add a line to report for each break of the shift
                        For Each pi As TimeSheetBreak In breaks
                            If pi.BreakEnd IsNot Nothing Then
                                ' Reuses deductBreakMinutes for a single break's length. The
                                ' shift's summed deduction has already been applied above.
                                deductBreakMinutes = CInt(DateDiff(DateInterval.Minute, Convert.ToDateTime(pi.BreakStart), Convert.ToDateTime(pi.BreakEnd)))
                                Dim breakHours As Double = Convert.ToDouble(FormatNumber(deductBreakMinutes / 60.0, 2))
                                data = data & "      " & Await _translations.TranStr(eScreenID.LangOnly, "Break") & " " & Convert.ToDateTime(pi.BreakStart).ToShortTimeString & "-" & Convert.ToDateTime(pi.BreakEnd).ToShortTimeString & " " & breakHours & " Hrs" & Environment.NewLine
                            Else
                                ' A break with no end is shown as ongoing, with no hours.
                                data = data & "      " & Await _translations.TranStr(eScreenID.LangOnly, "On Break Since") & " " & Convert.ToDateTime(pi.BreakStart).ToShortTimeString & Environment.NewLine
                            End If
                        Next
                        ' Adds net shift hours, after any deduction, to the report total.
                        totalHrs += shiftHours
                    End While
                    ' Reader, command and connection are closed after each weekday, so the loop
                    ' opens seven connections in all.
                    Cm.Dispose()
                    Dr.Close()
                    Cn.Close()
                    Cn.Dispose()
                Next

                ' The footer lines end with a carriage return, while the body lines use
                ' Environment.NewLine.
                data = data & MiniReportFormat.DashedLineRpt() & vbCr
                data = data & MiniReportFormat.CenterLineRpt("TOTAL HOURS " & FormatNumber(totalHrs, 2), 40)
                data = data & vbCr & vbCr 'two line feeds at end of report
                Return data

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' On any failure the caller gets an empty string rather than a partial report.
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' returns non-cash gratuity amount declared
        ''' </summary>
        ''' <param name="userId"></param>
        ''' <returns></returns>
        Public Shared Async Function TipDeclarationNonCashTipsReceived(userId As Integer) As Task(Of Double)
            Try
                Dim tips As Double = 0
                ' Sums gratuity over all of the user's non-void, non-archived tickets and
                ' transactions, with no date range applied.
                Dim strSql As String = "Select Sum(Transactions.GratuityAmount) As SumOfGratuityAmount "
                strSql &= "From Tickets Inner Join Transactions On Tickets.TicketId = Transactions.TicketId "
                strSql &= "Where (Transactions.Void = 0) And (Tickets.Void = 0) And (Transactions.Archived = 0) And (Tickets.Archived = 0) And (Tickets.UserId = @UserId)"
                Dim Cn As New SqlConnection(ConnString(False))
                Cn.Open()
                Dim Cm As New SqlCommand(strSql, Cn)
                Cm.Parameters.AddWithValue("@UserId", userId)
                Dim Dr As SqlDataReader = Await Cm.ExecuteReaderAsync()
                While Await Dr.ReadAsync
                    ' With no matching rows the SUM is NULL. A default of 0 is passed for that
                    ' case, and the aggregate yields a single row.
                    tips = DbHelpers.DoubleOrDefault(Dr("SumOfGratuityAmount"), 0)
                End While
                Cm.Dispose()
                Dr.Close()
                Cn.Close()
                Cn.Dispose()
                Return tips
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' Nothing converts to 0 for a Double, so an error looks the same as no tips
                ' declared.
                Return Nothing
            End Try
        End Function

#End Region

    End Class

End Namespace
