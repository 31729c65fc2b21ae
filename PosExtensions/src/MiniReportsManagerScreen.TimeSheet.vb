' Builds the plain-text time sheet for the mini reports manager. An outer reader walks the enabled
' permissions in name order. For each permission, an inner query on a second connection lists its
' unarchived shifts with start and end times, hours, and every break. Worked minutes are summed
' across all permissions into one report total at the end. Any exception is logged and the
' function yields Nothing instead of a partial report.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Partial Public Class MiniReportsManagerScreen

    ''' <summary>
    ''' Returns the report text, plus the last time sheet query built (the one for the final
    ''' permission row read, or empty when there are no permissions), so the manager can show it.
    ''' </summary>
    Public Async Function TimeSheetReport() As Task(Of MiniReportInfo)
        Try

            'We are just making this string here so that we can pick it up at the point
            'when the report manager displays it.
            Dim sqlTimeSheet As String = String.Empty
            Dim reportData As String = String.Empty
            ' Despite its name and type, this accumulates minutes and is only turned into hours
            ' when the total line is formatted.
            Dim totalHours As Double = 0.0 'Variable to track total hours for the report

            Dim isEnabled As Boolean = Await MiscUtilities.GetBool("TimeClockBreaksEnabled", False)
            Dim displayBreaks As Boolean = Await MiscUtilities.GetBool("TimeClockDeductBreaks", False)

            ' The deduction note is printed only when both settings are on, although the actual
            ' deduction further down depends on TimeClockDeductBreaks alone.
            If isEnabled And displayBreaks Then

                Dim Text As String = " " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Breaks are deducted from total hours")
                reportData &= MiniReportFormat.CenterLineRpt(Text, 40) & Environment.NewLine

            End If

            Dim sql As String = "Select PermissionId, Permission From Permissions Where Disable = 0 Order By Permission Asc"
            Using connection As New System.Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                connection.Open()

                'create a new connection for the inner query 
                Using innerConnection As New System.Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                    innerConnection.Open()
                    Dim command As New SqlCommand(sql, connection)
                    Dim reader As SqlDataReader = Await command.ExecuteReaderAsync

                    Dim lastEndOfDay As LastEndOfDayInfo = Await PosExtensions.Manager.EndOfDay.ManagerEndOfDay.GetLastEndOfDay
                    Dim businessStartTime As DateTime = Await PosExtensions.Utilities.DateTimeHelpers.GetBusinessDayStartTime
                    'apply the business start time, we need to figure out what day it was if it's before start of business day.
                    'but the start of business day is what got used not midnight.
                    PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(lastEndOfDay.LastEndOfDayDate, businessStartTime)

                    If reader.HasRows Then

                        Do While reader.Read

                            ' Reset for every permission so its heading is written once, just
                            ' before its first shift; permissions without shifts get no heading at
                            ' all.
                            Dim showPermission As Boolean = True
                            sqlTimeSheet = "SELECT TimeSheet.TimeSheetId, TimeSheet.UserId, TimeSheet.ShiftStart, TimeSheet.ShiftEnd FROM Users "
                            sqlTimeSheet &= "INNER JOIN TimeSheet ON Users.UserId = TimeSheet.UserId WHERE "
                            sqlTimeSheet &= "TimeSheet.Archived = 0 And TimeSheet.PermissionId = " & CStr(reader("PermissionId"))
                            sqlTimeSheet &= "ORDER BY Users.LastName"

                            Dim command2 As New SqlCommand(sqlTimeSheet, innerConnection)
                            'connection is already open we just need to create a reader
                            Dim reader2 As SqlDataReader = Await command2.ExecuteReaderAsync

                            'Here we need to see if the break info was requested.
                            If reader2.HasRows Then

                                Do While reader2.Read

                                    Dim startTime As DateTime = reader2.Item("ShiftStart")
                                    Dim startTimeString As String = startTime.ToShortTimeString
                                    Dim breakTime As Integer = 0
                                    Dim minutes As Integer = 0
                                    Dim endTimeString As String
                                    Dim hoursText As String
                                    Dim BreakList As List(Of TimeSheetBreak) = Await TimeClock.TimeClock.GetTimeSheetBreaks(reader2.Item("TimeSheetId"))
                                    ' Only finished breaks count toward the deduction; an open
                                    ' break adds nothing. Breaks of 12:00-12:30 and 15:00-15:10
                                    ' give breakTime 40.
                                    For Each work In BreakList.Where(Function(x) x.BreakEnd.HasValue)
                                        breakTime += Convert.ToInt32(DateDiff("n", Convert.ToDateTime(work.BreakStart), Convert.ToDateTime(work.BreakEnd)))
                                    Next
                                    'Here the end time an also the break info will go in.
                                    If DBNull.Value.Equals(reader2("ShiftEnd")) Then

                                        endTimeString = String.Empty
                                        hoursText = Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Still Working")

                                    Else

                                        endTimeString = " - " & CDate(reader2.Item("ShiftEnd")).ToShortTimeString
                                        ' DateDiff with "n" counts minute boundaries crossed, so
                                        ' 09:00 to 17:30 gives 510.
                                        minutes = DateDiff("n", reader2.Item("ShiftStart"), reader2.Item("ShiftEnd"))

                                        If displayBreaks Then

                                            ' With 40 break minutes, 510 becomes 470, shown as
                                            ' FormatNumber(470 / 60, 2) = 7.83 Hrs.
                                            minutes = minutes - breakTime

                                        End If

                                        hoursText = FormatNumber(minutes / 60, 2) & " " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Hrs")

                                    End If

                                    ' Adds the same minutes shown on the line, deducted or not, so
                                    ' the total matches the per-shift figures.
                                    totalHours += minutes

                                    If showPermission Then
                                        reportData &= vbCrLf & vbCrLf & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, reader("Permission")), 40) & vbCrLf
                                    End If

                                    ' The user's full name is cut to 16 characters to fit the
                                    ' narrow line, and the user number is appended to tell similar
                                    ' names apart.
                                    reportData &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Left(Await MiscUtilities.UserFullNameFirstLast(reader2.Item("UserId")), 16) & " (User #" & reader2("UserId").ToString & ")", String.Empty) & Environment.NewLine
                                    reportData &= MiniReportFormat.ExpandLineRpt("  " & startTimeString & endTimeString, hoursText)

                                    ' Unlike the deduction above, every break is listed here, open
                                    ' ones included, which appear as "On Break Since" with no
                                    ' duration.
                                    For Each breakItem As TimeSheetBreak In BreakList
                                        If breakItem.BreakEnd.HasValue Then
                                            Dim breakMinutes As Integer = DateDiff(DateInterval.Minute, Convert.ToDateTime(breakItem.BreakStart), Convert.ToDateTime(breakItem.BreakEnd))
                                            ' Rounds to two decimals by formatting and parsing
                                            ' back; a 45 minute break shows as 0.75.
                                            Dim breakHours As Double = Convert.ToDouble(FormatNumber(breakMinutes / 60, 2))
                                            reportData &= vbCr & " " & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Break") & " " & Convert.ToDateTime(breakItem.BreakStart).ToShortTimeString & "-" & Convert.ToDateTime(breakItem.BreakEnd).ToShortTimeString, breakHours & " Hrs ")
                                        Else
                                            reportData &= vbCr & " " & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "On Break Since") & " " & Convert.ToDateTime(breakItem.BreakStart).ToShortTimeString, "")
                                        End If
                                    Next

                                    ' Cleared after the first shift so later shifts under this
                                    ' permission do not repeat the heading.
                                    showPermission = False
                                Loop

                            End If

                            reader2.Close()

                        Loop
                    End If
                    reader.Close()

                    command.Dispose()
                    connection.Close()
                    connection.Dispose()
                    innerConnection.Dispose()
                End Using
            End Using

            reportData &= Environment.NewLine & MiniReportFormat.DashedLineRpt()
            ' Converts the summed minutes to hours at the end, so 470 plus 510 minutes prints as
            ' 16.33 Hrs.
            Dim reportLine As String = FormatNumber(totalHours / 60, 2) & " " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Hrs")

            reportData = reportData & Environment.NewLine & Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReportsManagerScreen, "Report Total"), reportLine)
            reportData &= Environment.NewLine & Environment.NewLine

            ' The ReportText carries the whole formatted report, with the translated deduction
            ' note, headings, shift and break lines, and total.
            Dim info As New MiniReportInfo With {.Sql = sqlTimeSheet, .ReportText = reportData}


            Return info

        Catch ex As Exception
            ' Callers get Nothing on any failure and must check for it before reading the report.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
