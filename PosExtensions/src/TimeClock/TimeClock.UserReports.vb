' Builds plain-text mini reports for one user: a weekly schedule, a server liability report and a
' time card. The two SQL-backed reports run a parameterized query filtered by user and a date
' window. They append one formatted block per row to a string, using carriage returns as line
' breaks, and end with a dashed line and a total centered in 40 columns. The liability report is
' produced by a ServerLiabilityReport object. Each method logs any exception and returns a
' fallback string instead of throwing.
Option Strict Off

Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports System.Data.SqlClient

Namespace TimeClock
    Partial Public Class TimeClock

        ''' <summary>
        ''' Lists a user's shifts for the week that CurrentWeekStartDate derives from today's date
        ''' and startDay, with the role and hours of each shift and a weekly total.
        ''' </summary>
        Public Shared Async Function ScheduleByUser(startDay As Integer, userId As Integer, miniReportHeaderText As MiniReportHeaderText) As Task(Of String)
            Try
                Dim rptStr As String
                Dim sngTotHours As Double = 0.0
                Dim thisLocalDateTime = Now
                Dim today = thisLocalDateTime.ToShortDateString
                Dim weekStart = CurrentWeekStartDate(today, startDay)
                ' DATEDIFF returns duration in whole minutes, and every hour figure below is
                ' derived from it.
                Dim sqlString = "SELECT Permission, StartTime, EndTime, DATEDIFF(minute, StartTime, EndTime) AS duration "
                sqlString += "FROM Schedule INNER JOIN Permissions ON Schedule.PermissionId = Permissions.PermissionId "
                sqlString += "WHERE Schedule.UserId = @UserId And Schedule.StartTime >= "
                sqlString += "@WeekStart And Schedule.EndTime <= @WeekEnd"
                sqlString += " Order By ScheduleId"
                Dim strTemp As String
                rptStr = MiniReportFormat.MiniReportHeader(miniReportHeaderText, "SCHEDULE WEEK START " & weekStart) & vbCr
                Using thisConnection As New SqlConnection(ConnectionString.ConnString(False))
                    thisConnection.Open()
                    Using thisCommand As New SqlCommand(sqlString, thisConnection)
                        thisCommand.Parameters.AddWithValue("@UserId", userId)
                        thisCommand.Parameters.AddWithValue("@WeekStart", weekStart)
                        ' A shift is listed only if it both starts and ends inside the window from
                        ' weekStart to weekStart plus 7 days.
                        thisCommand.Parameters.AddWithValue("@WeekEnd", weekStart.AddDays(7))
                        Using thisReader = Await thisCommand.ExecuteReaderAsync
                            If (thisReader.HasRows) Then
                                Do While (Await thisReader.ReadAsync)
                                    Dim shiftDate = FormatDateTime(thisReader("StartTime"), DateFormat.ShortDate)
                                    strTemp = "  " & shiftDate & "  " & Convert.ToString(thisReader("Permission")) & vbCr
                                    strTemp += "  " & Format(thisReader("StartTime"), "h:mm tt") & " - " & Format(thisReader("EndTime"), "h:mm tt")
                                    ' Per-shift hours are minutes divided by 60 and shown to two
                                    ' decimals. For example, a 9:00 AM to 5:30 PM shift is 510
                                    ' minutes and prints as 8.50 Hrs.
                                    strTemp += "   " & FormatNumber(CDbl(thisReader("duration")) / 60, 2) & " Hrs" & vbCr & vbCr
                                    rptStr += strTemp
                                    ' The running total stays in minutes and is converted to hours
                                    ' only in the footer, so rounding on each line does not add
                                    ' up.
                                    sngTotHours += Convert.ToDouble(thisReader("duration"))
                                Loop
                            Else
                                ' With no matching shifts, the body is a single translated notice
                                ' and the footer total prints 0.00.
                                rptStr += vbCr & "               " & Await _translations.TranStr(Enums.eScreenID.None, "NOT SCHEDULED") & vbCr
                            End If
                            thisCommand.Dispose()
                            thisReader.Close()
                            thisConnection.Close()
                            thisConnection.Dispose()
                        End Using
                    End Using
                End Using
                rptStr += MiniReportFormat.DashedLineRpt() & vbCr
                rptStr += MiniReportFormat.CenterLineRpt("TOTAL HOURS " & FormatNumber(sngTotHours / 60, 2), 40)
                rptStr += vbCr & vbCr
                rptStr = rptStr.Replace(vbCr, vbCr)
                Return rptStr
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' Any failure, including a database error, yields an empty string rather than a
                ' partial report.
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Hands all the work to a ServerLiabilityReport built with the same header text and
        ''' returns its Report text. On failure it returns the literal "Error", unlike the empty
        ''' string the other reports return.
        ''' </summary>
        Public Shared Async Function ServerLiabilityReport(userId As Integer, miniReportHeaderText As MiniReportHeaderText) As Task(Of String)
            Try
                Dim liabilityReportInfo = Await New ServerLiabilityReport(miniReportHeaderText).ServerLiabilityReportInfo(userId)
                Return liabilityReportInfo.Report
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return "Error"
            End Try
        End Function

        ''' <summary>
        ''' Builds a time card for one user over a date range, with an optional header and optional
        ''' per-shift lines. The total footer is printed whenever at least one row matches.
        ''' </summary>
        Public Shared Async Function TimeCardByUser(businessWeekStartDay As String, miniReportHeaderText As MiniReportHeaderText, userId As Integer,
                                                    userFullName As String, title As String, startDate As Date, endDate As Date,
                                                    includeHeader As Boolean, includeShiftDetails As Boolean) As Task(Of String)
            Try
                Dim rptStr As String = String.Empty
                Dim totHours As Double = 0.0
                If includeHeader Then
                    rptStr += MiniReportFormat.MiniReportHeader(miniReportHeaderText, userFullName, title) & vbCr
                End If
                ' BETWEEN includes both ends, so a shift starting exactly at endDate is included.
                ' Only the start time is filtered, so a listed shift may end after endDate.
                Dim sqlStr As String = "Select * From TimeSheet Where (ShiftStart Between @StartDate And @EndDate" &
                    ") And (UserId = @UserId) Order By TimeSheetId Asc"
                Using thisConnection As New SqlConnection(ConnectionString.ConnString(False))
                    thisConnection.Open()
                    Using thisCommand As New SqlCommand(sqlStr, thisConnection)
                        thisCommand.Parameters.AddWithValue("@StartDate", startDate)
                        thisCommand.Parameters.AddWithValue("@EndDate", endDate)
                        thisCommand.Parameters.AddWithValue("@UserId", userId)
                        Dim thisReader = Await thisCommand.ExecuteReaderAsync
                        Dim shiftHours As Double
                        If Not thisReader.HasRows Then
                            ' Returning here also discards any header already built, so callers
                            ' get an empty string both when there are no shifts and when an error
                            ' occurs.
                            Return String.Empty
                        Else
                            rptStr += vbCr & vbCr & MiniReportFormat.CenterLineRpt(userFullName, 40) & vbCr
                        End If
                        If includeShiftDetails Then
                            rptStr += MiniReportFormat.DashedLineRpt & vbCr
                        End If
                        Do While (Await thisReader.ReadAsync)
                            ' Rows with no start or no end are skipped and add nothing to the
                            ' total.
                            If Not DbHelpers.IsDBNullStd(thisReader("ShiftStart")) AndAlso Not DbHelpers.IsDBNullStd(thisReader("ShiftEnd")) Then
                                shiftHours = CalculateShiftHours(Convert.ToDateTime(thisReader("ShiftStart")), Convert.ToDateTime(thisReader("ShiftEnd")))
                                If includeShiftDetails Then
                                    ' Each row is a three-letter day name plus the short date
                                    ' padded to 14 columns, then the time range padded to 13. The
                                    ' format hh:mmt keeps only the first letter of the AM/PM
                                    ' designator, e.g. 09:05A-05:30P.
                                    rptStr += "  " & MiscUtilities.PadSpaces(Left(Format(thisReader("ShiftStart"), "dddd"), 3) & " " & Convert.ToDateTime(thisReader("ShiftStart")).ToShortDateString, 14)
                                    rptStr += " " & MiscUtilities.PadSpaces(Format(thisReader("ShiftStart"), "hh:mmt") & "-" & Format(thisReader("ShiftEnd"), "hh:mmt"), 13)
                                    rptStr += " " & FormatNumber(shiftHours, 2) & " hrs" & vbCr
                                End If
                                ' Unlike the schedule report, this running total is already in
                                ' hours, as returned by CalculateShiftHours.
                                totHours += shiftHours
                            End If
                        Loop
                        thisReader.Close()
                        rptStr += MiniReportFormat.DashedLineRpt & vbCr
                        rptStr += MiniReportFormat.CenterLineRpt(userFullName & " TOTAL " & FormatNumber(totHours, 2) & " HOURS", 40)
                        rptStr += vbCr & vbCr
                        rptStr = rptStr.Replace(vbCr, vbCr)
                        Return rptStr
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
