' Each test writes its own time sheet or schedule rows through AppDBContext, runs a TimeClock
' routine on them and reads back the stored result or the report text. Each test uses a different
' user id, which keeps its rows apart in the shared database.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The time clock's labor cost and the week schedule report on the store database: overtime with
''' only the first threshold set, a break still running, and a shift on the last day of the week.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>
    ''' Saves one time sheet and returns its store-generated id, which is read after
    ''' SaveChangesAsync has filled it in. A shift end of Nothing leaves the sheet open, since
    ''' IsClockedOut follows whether an end was given.
    ''' </summary>
    Private Shared Async Function AddTimeSheet(userId As Integer, shiftStart As Date, shiftEnd As Date?, hourlyPay As Double) As Task(Of Integer)
        Using db As New AppDBContext()
            Dim sheet As New TimeSheet With {.UserId = userId, .PermissionId = 2, .ShiftStart = shiftStart, .ShiftEnd = shiftEnd, .HourlyPay = hourlyPay, .IsClockedOut = shiftEnd.HasValue}
            db.TimeSheet.Add(sheet)
            Await db.SaveChangesAsync()
            Return sheet.TimeSheetID
        End Using
    End Function

    <Fact>
    Public Async Function WithOnlyTheFirstOvertimeThresholdSetAllOvertimeIsPaidAtTheFirstRate() As Task
        Dim id = Await AddTimeSheet(9201, #2025-03-04 08:00:00#, #2025-03-04 18:00:00#, 10.0)
        ' The second threshold is passed as 0, so the 2 hours past 8 in this 10-hour shift are all
        ' expected at the first rate.
        Assert.True(Await TimeClock.TimeClock.UpdateTimeSheetLaborCost(id, 8, 1.5, 0, 2))
        Using db As New AppDBContext()
            Dim sheet = db.TimeSheet.Single(Function(x) x.TimeSheetID = id)
            Assert.Equal(2.0, sheet.OTHours1.Value)
            Assert.Equal(0.0, sheet.OTHours2.Value)
            ' 10 x 8 + 10 x 1.5 x 2
            Assert.Equal(110.0, sheet.LaborCost.Value)
        End Using
    End Function

    <Fact>
    Public Async Function ABreakStillRunningIsDeductedUpToNowFromAnOpenShift() As Task
        Dim setting As New LocationSettingsNumeric With {.SettingKey = "TimeClockDeductBreaks", .SettingValue = 1, .RowGuid = Guid.NewGuid()}
        Using db As New AppDBContext()
            db.NumericSettings.Add(setting)
            Await db.SaveChangesAsync()
        End Using
        ' The Finally removes the setting even if an assertion fails, so later tests on this
        ' database do not deduct breaks.
        Try
            Dim id = Await AddTimeSheet(9202, Now.AddHours(-3), Nothing, 10.0)
            Using db As New AppDBContext()
                ' The break has no end, so only the routine's handling of a running break can
                ' bring the cost below the 30 that 3 hours at 10 would give.
                db.TimeSheetBreaks.Add(New TimeSheetBreak With {.TimeSheetId = id, .BreakStart = Now.AddHours(-1)})
                Await db.SaveChangesAsync()
            End Using
            Assert.True(Await TimeClock.TimeClock.UpdateTimeSheetLaborCost(id, 8, 1.5, 12, 2))
            ' The range allows for the seconds that pass between the Now readings here and inside
            ' the routine.
            Using db As New AppDBContext()
                ' About 3 hours less the 1 hour on break, at 10 an hour.
                Assert.InRange(db.TimeSheet.Single(Function(x) x.TimeSheetID = id).LaborCost.Value, 19.5, 20.5)
            End Using
        Finally
            Using db As New AppDBContext()
                db.NumericSettings.Remove(db.NumericSettings.Single(Function(x) x.SettingID = setting.SettingID))
                db.SaveChanges()
            End Using
        End Try
    End Function

    <Fact>
    Public Async Function TheWeekScheduleReportCountsAShiftOnTheSeventhDay() As Task
        Dim startDay = Weekday(Now, FirstDayOfWeek.Sunday)
        Dim weekStart = TimeClock.TimeClock.CurrentWeekStartDate(Now.ToShortDateString, startDay)
        Using db As New AppDBContext()
            ' The shift falls on weekStart plus six days, the last of the seven, and runs from
            ' 10:00 to 14:00, which gives the 4.00 hours the report must total.
            db.Schedules.Add(New Schedule With {.UserId = 9203, .PermissionId = 2, .SchDate = weekStart.AddDays(6), .StartTime = weekStart.AddDays(6).AddHours(10), .EndTime = weekStart.AddDays(6).AddHours(14)})
            Await db.SaveChangesAsync()
        End Using
        Dim report = Await TimeClock.TimeClock.ScheduleByUser(startDay, 9203, New MiniReportHeaderText())
        Assert.Contains("TOTAL HOURS 4.00", report)
    End Function

End Class
