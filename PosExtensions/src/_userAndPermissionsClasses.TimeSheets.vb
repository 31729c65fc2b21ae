' Builds the time clock views for one user. TimeSheet returns one display-ready TimeSheet per
' clock-in whose ShiftStart falls in a range adjusted to the business day. Schedule returns that
' user's Schedule rows for a range, plus hour and labor totals. Both methods turn the given dates
' into range bounds with the DateTimeHelpers start and end calculators, run a parameterized SQL
' Server query, and map each row through the OrDefault converters, so nulls become zero, false,
' empty text or the current time. Caller-supplied label strings are joined into the text fields,
' and permission names come from the passed PermissionsList rather than from the database. Both
' methods log any exception and return Nothing instead of throwing.
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.ImportStringMethods
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class _userAndPermissionsClasses
    ''' <summary>
    ''' The underscore-prefixed text parameters are label prefixes joined into the display fields.
    ''' The overtime thresholds and rates are only forwarded to UpdateTimeSheetLabor and are not
    ''' used in the query or mapping.
    ''' </summary>
    Public Shared Async Function TimeSheet(ByVal User As User, ByVal PermissionsList As List(Of Permission),
                                           ByVal TimeShiftStart As DateTime, ByVal TimeShiftEnd As DateTime,
                                           ByVal _businessDayStartTime As DateTime, ByVal _overtimeHours1 As Double,
                                           ByVal _overtimeHoursRate1 As Double, ByVal _overtimeHours2 As Double,
                                           ByVal _overtimeHoursRate2 As Double, ByVal _hoursText As String,
                                           ByVal _clockInText As String, ByVal _clockOutText As String,
                                           ByVal _stillClockedInText As String, ByVal _laborCostText As String,
                                           ByVal _cashTipsText As String) _
                                           As Task(Of IEnumerable(Of TimeSheet))
        Try
            Dim timeSheets As New List(Of TimeSheet)
            ' Both bounds come back from the helpers as strings and are bound as parameters. SQL
            ' BETWEEN includes both ends, so a shift starting exactly at shiftEnd is still
            ' returned.
            Dim shiftStart As String = PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(TimeShiftStart, _businessDayStartTime)
            Dim shiftEnd As String = PosExtensions.Utilities.DateTimeHelpers.CalculateEndTime(TimeShiftEnd, _businessDayStartTime)

            ' This is awaited before the connection opens, so anything it writes to TimeSheet rows
            ' is finished before LaborCost and the overtime columns are read below.
            Await PosExtensions.TimeClock.TimeClock.UpdateTimeSheetLabor(
            0, _overtimeHours1, _overtimeHoursRate1, _overtimeHours2, _overtimeHoursRate2)

            Dim SelString As String
            SelString = "Select DateDiff('n',[ShiftStart],[ShiftEnd])/60 AS ShiftHours, PermissionId, "
            SelString += "ShiftStart, ShiftEnd, GratuitiesCash, GratuitiesNonCash, "
            SelString += "UseBank, StartBank, EndBank, HouseBank, TimeSheetID, "
            SelString += "OTHours1, OTHours2, LaborCost, IsClockedOut "
            SelString += "From TimeSheet "
            SelString += "Where UserId = @userId And  ShiftStart between @shiftStart And @shiftEnd"
            ' Rows come highest TimeSheetID first, and the returned list keeps that order because
            ' rows are appended as read.
            SelString += " Order By TimeSheetID Desc"

            SelString = SelString.Replace("'n'", """n""")
            SelString = SelString.Replace("DateValue", "")

            Using tsconn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                tsconn.Open()

                Using tscmd As New SqlClient.SqlCommand(SelString, tsconn)
                    tscmd.Parameters.AddWithValue("@userId", User.UserId)
                    tscmd.Parameters.AddWithValue("@shiftStart", shiftStart)
                    tscmd.Parameters.AddWithValue("@shiftEnd", shiftEnd)
                    Using TimeSheetDr As SqlClient.SqlDataReader = Await tscmd.ExecuteReaderAsync

                        While Await TimeSheetDr.ReadAsync()
                            Dim SumHours As Double = DoubleOrDefault(TimeSheetDr("ShiftHours"), 0)
                            Dim _clockOutTime As String = StringOrDefault(TimeSheetDr("ShiftEnd"), "")

                            Dim sheet As New TimeSheet
                            With sheet
                                .UserId = User.UserId
                                .TimeSheetID = IntOrDefault(TimeSheetDr("TimeSheetID"), 0)
                                .PermissionId = IntOrDefault(TimeSheetDr("PermissionId"), 0)
                                ' A null ShiftStart becomes the current time, and that substituted
                                ' value also feeds ClockInText.
                                .ShiftStart = DateOrDefault(TimeSheetDr("ShiftStart"), Now)
                                .GratuitiesCash = DoubleOrDefault(TimeSheetDr("GratuitiesCash"), 0)
                                .GratuitiesNonCash = DoubleOrDefault(TimeSheetDr("GratuitiesNonCash"), 0)
                                .UseBank = BoolOrDefault(TimeSheetDr("UseBank"), False)
                                .StartBank = DoubleOrDefault(TimeSheetDr("StartBank"), 0)
                                .EndBank = DoubleOrDefault(TimeSheetDr("EndBank"), 0)
                                .HouseBank = BoolOrDefault(TimeSheetDr("HouseBank"), False)
                                .LaborCost = DoubleOrDefault(TimeSheetDr("LaborCost"), 0)
                                .OTHours1 = DoubleOrDefault(TimeSheetDr("OTHours1"), 0)
                                .OTHours2 = DoubleOrDefault(TimeSheetDr("OTHours2"), 0)
                                .IsClockedOut = BoolOrDefault(TimeSheetDr("IsClockedOut"), False)
                                ' The duration is minutes from the raw ShiftStart to ShiftEnd, or
                                ' to now while ShiftEnd is null, divided by 60 and shown to two
                                ' decimals. For example, 09:00 to 13:30 is 270 minutes, giving
                                ' "4.50" followed by the hours label.
                                .DurationText = FormatNumber((DateDiff("n", TimeSheetDr("ShiftStart"), DateOrDefault(TimeSheetDr("ShiftEnd"), Now)) / 60), 2) & " " & _hoursText
                                .ClockInText = _clockInText & ": " & CDate(.ShiftStart).ToShortDateString & " " & Format(.ShiftStart, "h:mm tt")
                                ' Only rows flagged IsClockedOut show the end date and time. Any
                                ' other row gets the still-clocked-in label, whether or not
                                ' ShiftEnd holds a value.
                                .ClockOutText = If(.IsClockedOut, _clockOutText & ": " & CDate(TimeSheetDr("ShiftEnd")).ToShortDateString & " " & Format(TimeSheetDr("ShiftEnd"), "h:mm tt"), _stillClockedInText)

                                Dim permissionId As Integer = If(.PermissionId, 0)
                                ' The first permission with a matching id supplies the name. With
                                ' no match, PermissionText is Nothing.
                                .PermissionText = PermissionsList.Where(Function(x) x.PermissionId = permissionId).Select(Function(x) x.Permission1).FirstOrDefault
                                ' FormatCurrency uses the current culture's currency symbol and
                                ' decimal places.
                                .LaborCostText = _laborCostText & ": " & FormatCurrency(.LaborCost, , , , )
                                .CashTipsText = _cashTipsText & ": " & FormatCurrency(.GratuitiesCash, , , , )
                            End With
                            timeSheets.Add(sheet)

                        End While
                        tscmd.Dispose()
                        TimeSheetDr.Close()
                        tsconn.Close()
                        tsconn.Dispose()
                    End Using
                End Using
            End Using

            ' A range with no rows yields an empty list, not Nothing.
            Return timeSheets

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            ' Nothing means an exception was caught and logged here rather than rethrown, so
            ' callers must check for it.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a ScheduleInfo holding every matched row plus totals. Unlike TimeSheet, it does not
    ''' call UpdateTimeSheetLabor first, and each row's cost comes from its own HourlyPay column.
    ''' </summary>
    Public Shared Async Function Schedule(ByVal User As User, ByVal PermissionsList As List(Of Permission),
                                          ByVal ScheduleStart As DateTime, ByVal ScheduleEnd As DateTime,
                                          ByVal _businessDayStartTime As DateTime, ByVal _notesText As String,
                                          ByVal _noNotesText As String, ByVal _laborCostText As String) _
                                          As Task(Of ScheduleInfo)
        Try
            Dim laborCost, tshrs, tslbr, tothrs As Double
            tshrs = 0 : laborCost = 0 : tothrs = 0 : tslbr = 0
            Dim result As New ScheduleInfo
            Dim SelString As String = ""
            Dim schStart As String = PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(ScheduleStart, _businessDayStartTime)
            Dim schEnd As String = PosExtensions.Utilities.DateTimeHelpers.CalculateEndTime(ScheduleEnd, _businessDayStartTime)

            ' Select * means every column read by name below must exist in the Schedule table. The
            ' SchDate bounds are inclusive at both ends.
            SelString = "Select * From Schedule Where SchDate between @schStart And @schEnd"

            ' Rows are ordered by date, then by ScheduleId for entries on the same date, and
            ' result.Schedule keeps that order.
            SelString += " And Schedule.UserId = @userId Order By SchDate, ScheduleId"

            Using sconn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))

                sconn.Open()

                Using scmd As New SqlClient.SqlCommand(SelString, sconn)
                    scmd.Parameters.AddWithValue("@schStart", schStart)
                    scmd.Parameters.AddWithValue("@schEnd", schEnd)
                    scmd.Parameters.AddWithValue("@userId", User.UserId)
                    Using sched As SqlClient.SqlDataReader = Await scmd.ExecuteReaderAsync
                        While Await sched.ReadAsync()
                            Dim schItem As New Schedule
                            schItem.ScheduleId = IntOrDefault(sched("ScheduleId"), 0)
                            schItem.UserId = IntOrDefault(sched("UserId"), 0)
                            schItem.SchDate = DateOrDefault(sched("SchDate"), Now)
                            schItem.ShiftId = IntOrDefault(sched("ShiftId"), 0)
                            schItem.PermissionId = IntOrDefault(sched("PermissionId"), 0)

                            schItem.Notes = StringOrDefault(sched("Notes"), "")
                            ' Null and empty notes both end as "", so both show the no-notes label
                            ' instead of a prefixed note.
                            schItem.NotesText = If(Len(schItem.Notes) > 0, _notesText & ": " & schItem.Notes, _noNotesText)
                            schItem.HourlyPay = DoubleOrDefault(sched("HourlyPay"), 0)
                            ' The lambda reads schItem from the current iteration, so each row
                            ' looks up its own PermissionId. It yields Nothing when no permission
                            ' matches.
                            schItem.PermissionText = PermissionsList.Where(Function(x) x.PermissionId = schItem.PermissionId).Select(Function(x) x.Permission1).FirstOrDefault
                            Dim schshiftid As Integer = If(schItem.ShiftId, 0)

                            ' The row cost is HourlyPay times tshrs. Both laborCost and tshrs then
                            ' feed the running totals below.
                            laborCost = DoubleOrDefault(sched("HourlyPay"), 0) * tshrs

                            schItem.LaborCostText = _laborCostText & ": " & FormatCurrency(laborCost)
                            ' HoursText is always set to empty text for schedule rows.
                            schItem.HoursText = ""
                            ' These are running totals over every row read. They are copied into result only
                            ' after the loop ends.
                            tslbr = tslbr + laborCost
                            tothrs = tothrs + tshrs
                            result.Schedule.Add(schItem)
                        End While
                        scmd.Dispose()
                        sched.Close()

                        sconn.Close()
                        sconn.Dispose()
                    End Using
                End Using
            End Using
            ' With no rows read, both totals stay at their starting value of 0 and the Schedule
            ' list gains no entries.
            result.TotalHours = tothrs
            result.LaborCost = tslbr
            Return result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function
End Class
