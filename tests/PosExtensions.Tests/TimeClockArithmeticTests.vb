' Each test stores a closed shift for user 2 through AddShift, runs a TimeClock routine on it, and
' checks either the stored overtime and cost or the printed time card. The time card test first
' turns on the two break settings that already exist in the seeded data.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The time clock's hours and break arithmetic (010 TimeClock) on a fresh store database: the
''' labor cost of a shift in its overtime tiers, and the time card's hours with breaks deducted.
''' </summary>
<Collection("Store database")>
Public Class TimeClockArithmeticTests
    Implements IClassFixture(Of StoreDatabase)

    Public Sub New(database As StoreDatabase)
    End Sub

    ''' <summary>
    ''' Break times come in start and end pairs, because the loop steps by two and reads i + 1. The
    ''' sheet is saved first so its id exists for the breaks to reference.
    ''' </summary>
    Private Shared Async Function AddShift(shiftStart As Date, shiftEnd As Date, hourlyPay As Double, ParamArray breaks As Date()) As Task(Of Integer)
        Using db As New AppDBContext()
            Dim sheet As New TimeSheet With {.UserId = 2, .PermissionId = 2, .ShiftStart = shiftStart, .ShiftEnd = shiftEnd, .HourlyPay = hourlyPay, .IsClockedOut = True}
            db.TimeSheet.Add(sheet)
            Await db.SaveChangesAsync()
            For i = 0 To breaks.Length - 1 Step 2
                db.TimeSheetBreaks.Add(New TimeSheetBreak With {.TimeSheetId = sheet.TimeSheetID, .BreakStart = breaks(i), .BreakEnd = breaks(i + 1)})
            Next
            Await db.SaveChangesAsync()
            Return sheet.TimeSheetID
        End Using
    End Function

    <Fact>
    Public Async Function AFourteenHourShiftIsPaidEightRegularFourAtTheFirstRateAndTwoAtTheSecond() As Task
        Dim id = Await AddShift(#2026-01-05 08:00:00#, #2026-01-05 22:00:00#, 10.0)
        ' Thresholds 8 and 12 split this 14-hour shift into 8 regular hours, 4 hours at 1.5 and 2
        ' hours at 2.
        Assert.True(Await TimeClock.TimeClock.UpdateTimeSheetLaborCost(id, 8, 1.5, 12, 2))
        Using db As New AppDBContext()
            Dim sheet = db.TimeSheet.Single(Function(x) x.TimeSheetID = id)
            Assert.Equal(4.0, sheet.OTHours1.Value)
            Assert.Equal(2.0, sheet.OTHours2.Value)
            ' 10 x 8 + 10 x 1.5 x 4 + 10 x 2 x 2
            Assert.Equal(180.0, sheet.LaborCost.Value)
        End Using
    End Function

    <Fact>
    Public Async Function TheTimeCardDeductsEndedBreaksFromTheShiftWhenBreaksAreDeducted() As Task
        Using db As New AppDBContext()
            ' Both settings are updated in place on existing rows rather than added as new ones.
            For Each setting In db.BooleanSettings.Where(Function(x) x.SettingKey = "TimeClockDeductBreaks" OrElse x.SettingKey = "TimeClockBreaksEnabled").ToList()
                setting.SettingValue = True
            Next
            Await db.SaveChangesAsync()
        End Using
        Dim weekStart = TimeClock.TimeClock.CurrentWeekStartDate(Now.ToShortDateString, 2)
        ' 9:00 to 17:30 is 8.50 hours; a 45-minute break leaves 7.75.
        Await AddShift(weekStart.AddHours(9), weekStart.AddHours(17.5), 9.0, weekStart.AddHours(12), weekStart.AddHours(12.75))
        Dim card = Await TimeClock.TimeClock.TimeClockTimeCard(2, New MiniReportHeaderText(), 2, "Sam Server", "TIME CARD", Nothing, Nothing)
        Assert.Contains("09:00AM - 05:30PM 7.75 Hrs", card)
        ' The card is expected to show the 0.75 hours of the break as well as the net 7.75.
        Assert.Contains("0.75 Hrs", card)
        Assert.Contains("TOTAL HOURS 7.75", card)
    End Function

End Class
