' Builds printable text schedules for one employee over a date range, and checks whether any
' schedule row refers to a given shift. Both report builders print a header, then query Schedule
' joined to Permissions for that user between the date bounds. They add a two-line entry per shift
' and then a total in hours. Durations come from SQL DATEDIFF in minutes and are divided by 60
' only for display. Each method opens and closes its own connection, so nothing is shared between
' calls. Errors are logged and turned into a fallback return value instead of being rethrown.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Public Class EmployeeSchedule
    ''' <summary>
    ''' The report's upper bound is endDate plus six days, so passing a week's first day as endDate
    ''' covers that whole week. The "Hrs" label is translated once up front and reused for every
    ''' row.
    ''' </summary>
    Public Shared Async Function PrintEmployeeScheduleX(userId As Integer, startDate As Date, endDate As Date) As Task(Of String)

        Try

            Dim hoursLabel = Await _translations.TranStr(eScreenID.Miscellaneous, "Hrs")

            Dim printString As String = ""
            Dim textLine As String = ""

            Dim totalHours As Double




            textLine = ""

            printString = ""

            ' Title, employee full name and the date range as passed in are each centered through
            ' PrintStoreInfo. The range shown is startDate-endDate, not the widened query bound.
            printString = ReceiptPrinter.PrintStoreInfo(Await _translations.TranStr(eScreenID.Miscellaneous, "Employee Schedule")) & Strings.ChrW(10)
            printString = printString & ReceiptPrinter.PrintStoreInfo(Await MiscUtilities.UserFullNameFirstLast(userId))
            printString = printString & ReceiptPrinter.PrintStoreInfo(startDate.ToShortDateString() & "-" &
                                                                     endDate.ToShortDateString()) & Strings.ChrW(10) & Strings.ChrW(10)

            Dim sql = ""

            sql = "SELECT Permission, StartTime, EndTime, DATEDIFF(minute, StartTime, EndTime) AS duration "
            sql = sql & "FROM Schedule INNER JOIN Permissions ON Schedule.PermissionId = Permissions.PermissionId "
            '' Specific employee
            sql = sql & "WHERE Schedule.UserId = " & userId.ToString & " And Schedule.StartTime >= "
            ' Example: endDate of 1 March gives the condition EndTime <= 7 March. A shift must
            ' both start on or after startDate and end by that bound to be listed.
            sql = sql & Convert.ToString(MiscUtilities.MakeUSDate(startDate)) & " And Schedule.EndTime <=" &
                  Convert.ToString(MiscUtilities.MakeUSDate(endDate.AddDays(6)))
            sql = sql & " Order By ScheduleId"

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()



                Using command As New SqlCommand(sql, connection)
                    Using schedReader As SqlDataReader = Await command.ExecuteReaderAsync


                        If schedReader.HasRows Then
                            Do While Await schedReader.ReadAsync
                                ' Each row yields a date-and-permission line, then a time-range
                                ' line with that shift's hours. Example: 9:00 AM to 5:30 PM gives
                                ' DATEDIFF 510, shown as 8.50.
                                textLine = "  " & Strings.FormatDateTime(schedReader("StartTime"), DateFormat.ShortDate) & "  " &
                                           Convert.ToString(schedReader("Permission")) & vbCrLf &
                                           "  " & Strings.Format(schedReader("StartTime"), "h:mm tt") & " - " &
                                           Strings.Format(schedReader("EndTime"), "h:mm tt") & "   " &
                                           Strings.FormatNumber(CDbl(schedReader("duration")) / 60, 2) & " " & hoursLabel &
                                           vbCrLf & vbCrLf

                                printString = printString & textLine
                                ' The running total is kept in minutes, not hours. Two shifts of
                                ' 510 and 240 minutes sum to 750, printed later as 12.50.
                                totalHours = totalHours + Convert.ToDouble(schedReader("duration"))
                            Loop
                        End If


                        command.Dispose()
                        schedReader.Close()
                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using


            ' Appended even when no rows matched, in which case the line reads TOTAL HOURS 0.00,
            ' centered in 40 columns.
            printString = printString & MiniReportFormat.CenterLineRpt("TOTAL HOURS " & Strings.FormatNumber(totalHours / 60, 2),
                                                                      40)


            Return printString
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Any failure, including a database error, yields this fixed text instead of a partial
            ' report.
            Return "employee schedule error"
        End Try

    End Function


    ''' <summary>
    ''' Unlike the variant above, the header comes from stored business settings and the end bound
    ''' is not widened. Each entry also shows a day abbreviation, and an empty result prints a
    ''' translated NOT SCHEDULED line with no total.
    ''' </summary>
    Public Shared Async Function PrintEmployeeSchedule(userId As Integer, startDate As Date, endDate As Date) _
        As Task(Of String)
        Try
            Dim totalHoursWorked = 0.0
            Dim totalHoursWorkedString = String.Empty

            Dim miniHeader As New MiniReportHeaderText()
            With miniHeader
                .BusinessName = Await MiscUtilities.GetString("BusinessName", "")
                .BusinessAddress = Await MiscUtilities.GetString("BusinessAddress", "")
                .BusinessAddressLine2 = Await MiscUtilities.GetString("BusinessAddressLine2", "")
                .BusinessCity = Await MiscUtilities.GetString("BusinessCity", "")
                .BusinessRegion = Await MiscUtilities.GetString("BusinessRegion", "")
                .BusinessPostalCode = Await MiscUtilities.GetString("BusinessPostalCode", "")
                .BusinessTelephone = Await MiscUtilities.GetString("BusinessTelephone", "")
            End With


            Dim userName = Await MiscUtilities.UserFullNameFirstLast(userId)
            ' FormatDateTime with ShortDate drops any time of day before MakeUSDate converts the
            ' text. The results serve both as SQL bounds and, with apostrophes removed, as the
            ' printed range.
            Dim startDateString = MiscUtilities.MakeUSDate(FormatDateTime(startDate, DateFormat.ShortDate))
            Dim endDateString = MiscUtilities.MakeUSDate(FormatDateTime(endDate, DateFormat.ShortDate))
            Dim strSql As String = "SELECT Permission, StartTime, EndTime, DATEDIFF(minute, StartTime, EndTime) AS duration "
            strSql = strSql & "FROM Schedule INNER JOIN Permissions ON Schedule.PermissionId = Permissions.PermissionId "
            strSql = strSql + "WHERE Schedule.UserId = " & userId & " And Schedule.StartTime >= " & startDateString &
                     " "
            strSql += " And Schedule.EndTime <= " & endDateString & "  Order By ScheduleId"


            totalHoursWorkedString += MiniReportFormat.BusinessInfo(miniHeader) & Chr(13)

            ' '' Begin printing report
            totalHoursWorkedString += MiniReportFormat.DashedLineRpt() & Chr(13)
            totalHoursWorkedString += MiniReportFormat.CenterLineRpt("EMPLOYEE SCHEDULE", 40) & Chr(13)
            totalHoursWorkedString += MiniReportFormat.CenterLineRpt(userName, 40) & Chr(13)
            ' Apostrophes are stripped only for display, because the same strings are placed into
            ' the query as literals.
            totalHoursWorkedString += MiniReportFormat.CenterLineRpt(Strings.Replace(CStr(startDateString), ChrW(39), "") &
                                      " - " & Strings.Replace(CStr(endDateString), ChrW(39), ""), 40) &
                                      Chr(13)
            totalHoursWorkedString += MiniReportFormat.DashedLineRpt() & Chr(13) & Chr(13)

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlCommand(strSql, connection)
                    Using scheduleReader As SqlDataReader = Await command.ExecuteReaderAsync()
                        Dim nextLine = String.Empty
                        ' Saved in a local because it is tested again after the reader has been
                        ' closed.
                        Dim hasRows = scheduleReader.HasRows
                        If hasRows Then
                            Do While Await scheduleReader.ReadAsync
                                Dim startDateWithDayString = FormatDateTime(scheduleReader("StartTime"), DateFormat.ShortDate)
                                ' A null StartTime falls back to the current time. The date is
                                ' rebuilt without its time part so "ddd" yields a day abbreviation
                                ' such as Mon in the current culture.
                                Dim date1 = (DbHelpers.DateOrDefault(scheduleReader("StartTime"), Now))
                                Dim shortDateTimeString = New DateTime(date1.Year, date1.Month, date1.Day).ToString("ddd")
                                nextLine = "  " & shortDateTimeString & " " & startDateWithDayString & "  " &
                                           Convert.ToString(scheduleReader("Permission")) & vbCrLf &
                                           "  " & Strings.Format(scheduleReader("StartTime"), "h:mm tt") & " - " &
                                           Strings.Format(scheduleReader("EndTime"), "h:mm tt") & "   " &
                                           Strings.FormatNumber(CDbl(scheduleReader("duration")) / 60, 2) & " Hrs" &
                                           vbCrLf & vbCrLf
                                totalHoursWorkedString += nextLine
                                totalHoursWorked += Convert.ToDouble(scheduleReader("duration"))
                            Loop
                        Else
                            ' The leading spaces indent the translated message roughly toward the
                            ' middle of the line.
                            totalHoursWorkedString += Chr(13) & "               " & Await _translations.TranStr(eScreenID.General, "NOT SCHEDULED") & Chr(13) & Chr(10)
                        End If

                        command.Dispose()
                        scheduleReader.Close()
                        connection.Close()
                        connection.Dispose()

                        ' The dashed line and total appear only when at least one shift was
                        ' listed, which keeps them out of the NOT SCHEDULED case.
                        If hasRows Then
                            totalHoursWorkedString += MiniReportFormat.DashedLineRpt() & Chr(13) & Chr(10)
                            totalHoursWorkedString += MiniReportFormat.CenterLineRpt("TOTAL HOURS " & Strings.FormatNumber(totalHoursWorked / 60, 2),
                                                                                      40)
                        End If
                    End Using
                End Using
            End Using

            totalHoursWorkedString += Chr(13) & Chr(13) & Chr(10)

            totalHoursWorkedString = totalHoursWorkedString.Replace(vbCrLf, Chr(13))
            Return totalHoursWorkedString
        Catch ex As Exception
            WriteErrorLog(ex)
            ' An empty string signals failure here, unlike the fixed message returned by the other
            ' report.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Uses TOP 1 because only the existence of a matching row matters, not how many rows there
    ''' are.
    ''' </summary>
    Public Shared Async Function ScheduleShiftInUse(shiftId As Integer) As Task(Of Boolean)

        Try

            Dim blnHasRows = False

            Dim strSql = "Select Top 1 ScheduleId From Schedule Where ShiftId = " & shiftId

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlCommand(strSql, connection)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync()

                        blnHasRows = reader.HasRows

                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using


            Return blnHasRows

        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failed lookup reports the shift as in use. Callers therefore treat an error the
            ' same as a shift that schedules still reference.
            Return True

        End Try


    End Function


End Class
