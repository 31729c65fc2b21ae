' Supports the employee time clock. Private helpers turn shift times into hours, format dates as
' short labels, pad text, find where a pay week starts and build an ORDER BY clause. The CRUD
' methods read an employee's newest time sheet row and its breaks. UserTimeClockStatus reads that
' row with a SqlClient reader, then calls GetTimeSheetBreaks, which opens its own Entity Framework
' context. Every method catches its own exceptions and logs them with its name; where a value is
' due it returns a fallback such as 0, an empty string, Now, a space or Nothing, so callers must
' check for these.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic


Namespace TimeClock
    Partial Public Class TimeClock

#Region "Private Methods"


        Private Shared Function CalculateShiftHours(ByVal shiftStart As Date, ByVal shiftEnd As Date) As Double
            'Note that ShiftEnd is normally the time period from ShiftStart to NOW but if it already had been clocked out then the 
            'value will be that of when the employee actually clocked out.
            Dim shiftHours As Double
            Try
                ' DateDiff with "n" counts whole minute boundaries crossed, so seconds are
                ' dropped. The minutes are divided by 60 and rounded to two places, so 8:00 to
                ' 16:45 gives 525 minutes and 8.75 hours, and 8:00 to 8:20 gives 0.33. An end
                ' before the start gives a negative result.
                shiftHours = CDbl(FormatNumber(CInt(DateDiff("n", shiftStart, shiftEnd)) / 60, 2))
                Return shiftHours
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CalculateShiftHours")
                ' Zero on failure looks the same as a shift that started and ended at the same
                ' minute.
                Return 0
            End Try
        End Function


        Private Shared Function IntToMonth(ByVal month As Integer) As String
            Try
                ' MonthName gives the full name, which is cut to three letters, so 3 becomes "Mar"
                ' under an English culture. A month outside 1 to 12 makes MonthName throw, and the
                ' method then returns an empty string.
                Return Left(MonthName(month, False), 3)
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "IntToMonth")
                Return String.Empty
            End Try
        End Function


        Private Shared Function IntToWeekDay(ByVal weekday As Integer, ByVal [date] As Date) As String
            Try
                ' The day is padded to two digits, so the 5th becomes "05". With weekday 4 and a
                ' date of 5 March, the result is "Wed Mar 05". The weekday argument is not checked
                ' against the date, so the caller must pass values that agree.
                Dim dayNum As String = CStr(DateAndTime.Day([date]))
                If Len(dayNum) = 1 Then dayNum = "0" & dayNum
                ' The weekday number counts from Sunday as day 1, as datepart gives it. The
                ' result has the form weekday, month, two-digit day, each name cut to three
                ' letters.
                Return (Left(WeekdayName(weekday, False, FirstDayOfWeek.Sunday), 3)) & " " & (IntToMonth(Month([date]))) & " " & dayNum.ToString
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "IntToWeekDay")
                Return String.Empty
            End Try
        End Function


        Private Shared Function PadTo5(ByVal stringToPad As String) As String
            Try
                ' Pads on the right with spaces up to five characters. Longer strings come back
                ' unchanged, not cut. Nothing has length 0, so it comes back as five spaces.
                If Len(stringToPad) < 5 Then
                    For i = 1 To 5 - Len(stringToPad)
                        stringToPad = stringToPad & " "
                    Next
                End If
                Return stringToPad
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PadTo5")
                Return stringToPad
            End Try
        End Function


        Public Shared Function CurrentWeekStartDate(ByVal dateString As String, ByVal weekEndingDay As Integer) As DateTime
            'This gets the beginning of the current week period based on the weekEndingDay
            Try
                ' Steps back from the given date one day at a time, starting with the date itself,
                ' for at most seven days. It returns the first date whose weekday number matches
                ' weekEndingDay, with Sunday as 1. For example, if the date is a Wednesday and
                ' weekEndingDay is 1, it returns the Sunday three days earlier. Any time of day in
                ' dateString is kept.
                For i = 0 To 6
                    Dim currentDay As Integer = (-i)
                    Dim dayOfWeek As Integer = Weekday(DateAdd("d", currentDay, dateString), FirstDayOfWeek.Sunday)
                    If dayOfWeek = weekEndingDay Then
                        Return DateAdd("d", currentDay, dateString)
                    End If
                Next
                ' Reached only when weekEndingDay is outside 1 to 7, because seven consecutive
                ' days cover every weekday.
                Return Now
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CurrentWeekStartDate")
                Return Now
            End Try
        End Function


        Private Shared Function OrderBySql(ByVal selectedOrderBy As DescriptionIntegerValuePair) As String
            Try
                Dim orderByClause As String
                ' The codes are not in column order: 0 and 1 sort on the shift date, 2 and 3 on
                ' cash gratuities, and 4 and 5 on shift hours. Any other value falls back to date
                ' ascending. Each clause starts with a space, so it can be appended straight to a
                ' query.
                Select Case selectedOrderBy.Value
                    Case 0
                        orderByClause = " Order By DateValue([ShiftStart]) Asc"
                    Case 1
                        orderByClause = " Order By DateValue([ShiftStart]) Desc"
                    Case 4
                        orderByClause = " Order By [ShiftHours] Asc"
                    Case 5
                        orderByClause = " Order By [ShiftHours] Desc"
                    Case 2
                        orderByClause = " Order By [GratuitiesCash] Asc"
                    Case 3
                        orderByClause = " Order By [GratuitiesCash] Desc"
                    Case Else
                        orderByClause = " Order By DateValue([ShiftStart]) Asc"
                End Select

                Return orderByClause
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "OrderBySql")
                ' A single space on failure, such as a Nothing argument, leaves an appended query
                ' with no ordering.
                Return " "
            End Try
        End Function


        Private Shared Sub InsertScheduleCountRecord(schedulePerUserShiftCount As List(Of SchedulePerUserShiftCountInfo), ByVal userId As Integer, ByVal scheduleDate As System.DateTime)
            Try
                ' Going through the short date string and back removes the time of day, so two
                ' shifts on the same calendar day match one record.
                Dim userDate As String = scheduleDate.ToShortDateString
                For Each shiftCountRecord In schedulePerUserShiftCount
                    If shiftCountRecord.UserId = userId And shiftCountRecord.ScheduleDate = CDate(userDate) Then
                        shiftCountRecord.Count += 1
                        ' The first match is incremented and the method returns, so each user and
                        ' day pair keeps a single counter record.
                        Return
                    End If
                Next
                ' No record exists yet for this user and day, so a new one starts at count 1 and
                ' is added to the caller's list in place.
                Dim shiftCount As New SchedulePerUserShiftCountInfo
                shiftCount.UserId = userId
                shiftCount.ScheduleDate = CDate(scheduleDate.ToShortDateString)
                shiftCount.Count = 1
                schedulePerUserShiftCount.Add(shiftCount)
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "InsertScheduleCountRecord")
            End Try
        End Sub


#End Region


#Region "CRUD"


        Public Shared Async Function UserTimeClockStatus(ByVal userId As Integer) As Task(Of TimeSheet)
            Try
                Dim timeSheet As New TimeSheet

                ' Top 1 ordered by TimeSheetID descending picks the most recently inserted row, so
                ' the loop below runs at most once.
                Dim sql As String = "Select Top 1 * From TimeSheet Where UserId = @UserId Order By TimeSheetID Desc"
                Dim tssqlCn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                tssqlCn.Open()
                Dim tssqlCmd As New SqlCommand(sql, tssqlCn)
                tssqlCmd.Parameters.AddWithValue("@UserId", userId)
                Dim reader As SqlDataReader = Await tssqlCmd.ExecuteReaderAsync

                If reader.HasRows Then
                    Do While Await reader.ReadAsync()
                        With timeSheet
                            'Create time sheet record
                            .TimeSheetID = DbHelpers.IntOrDefault(reader.Item("TimeSheetID"), 0)
                            .UserId = DbHelpers.IntOrDefault(reader.Item("UserId"), 0)
                            .PermissionId = DbHelpers.IntOrDefault(reader.Item("PermissionId"), 0)
                            ' A null start falls back to Now, and a null end falls back to the
                            ' start. A record with no end therefore gives zero hours if both
                            ' values are passed to CalculateShiftHours.
                            .ShiftStart = DbHelpers.DateOrDefault(reader.Item("ShiftStart"), Now)
                            .ShiftEnd = DbHelpers.DateOrDefault(reader.Item("ShiftEnd"), CDate(.ShiftStart))
                            .CashDrawerId = DbHelpers.IntOrDefault(reader.Item("CashDrawerId"), 1)
                            .GratuitiesCash = DbHelpers.DoubleOrDefault(reader.Item("GratuitiesCash"), 0.0)
                            .GratuitiesNonCash = DbHelpers.DoubleOrDefault(reader.Item("GratuitiesNonCash"), 0.0)
                            .UseBank = DbHelpers.BoolOrDefault(reader.Item("UseBank"), False)
                            .StartBank = DbHelpers.DoubleOrDefault(reader.Item("StartBank"), 0.0)
                            .EndBank = DbHelpers.DoubleOrDefault(reader.Item("EndBank"), 0.0)
                            .HouseBank = DbHelpers.BoolOrDefault(reader.Item("HouseBank"), False)
                            .PayType = DbHelpers.IntOrDefault(reader.Item("PayType"), 0)
                            .HourlyPay = DbHelpers.DoubleOrDefault(reader.Item("HourlyPay"), 0.0)
                            .OTHours1 = DbHelpers.DoubleOrDefault(reader.Item("OTHours1"), 0.0)
                            .OTHours2 = DbHelpers.DoubleOrDefault(reader.Item("OTHours2"), 0.0)
                            .LaborCost = DbHelpers.DoubleOrDefault(reader.Item("LaborCost"), 0.0)
                            ' After this field, the row's breaks are loaded by its TimeSheetID
                            ' through the separate context. That list can be Nothing if the break
                            ' query fails.
                            .IsClockedOut = DbHelpers.BoolOrDefault(reader.Item("IsClockedOut"), False)
                            'A third party id stores the id from a cloud source if this record is created by cloud backend
                            .ThirdPartyId = DbHelpers.StringOrDefault(reader.Item("ThirdPartyId"), String.Empty)
                            'Get the breaks
                            .TimeSheetBreaks = Await GetTimeSheetBreaks(.TimeSheetID)
                        End With
                    Loop
                Else
                    'Create empty object so UI values are empty or default without assuming user id assocation
                    With timeSheet
                        ' With no row, a placeholder is returned: TimeSheetID 0 marks that no
                        ' saved record exists, and IsClockedOut is True, so the user is treated as
                        ' clocked out. ThirdPartyId and the breaks are left unset.
                        .TimeSheetID = 0
                        .UserId = userId
                        .PermissionId = 0
                        .ShiftStart = Now
                        .ShiftEnd = .ShiftStart
                        .CashDrawerId = 1
                        .GratuitiesCash = 0.0
                        .GratuitiesNonCash = 0.0
                        .UseBank = False
                        .StartBank = 0.0
                        .EndBank = 0.0
                        .HouseBank = False
                        .PayType = 0
                        .HourlyPay = 0.0
                        .OTHours1 = 0.0
                        .OTHours2 = 0.0
                        .LaborCost = 0.0
                        .IsClockedOut = True
                    End With
                End If

                'Clean up
                tssqlCmd.Dispose()
                reader.Close()
                tssqlCn.Close()
                tssqlCn.Dispose()

                Return timeSheet
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UserTimeClockStatus")
                ' Nothing here means the lookup failed. This differs from the placeholder returned
                ' for a user with no time sheet rows.
                Return Nothing
            End Try
        End Function


        Public Shared Async Function GetTimeSheetBreaks(ByVal timeSheetId As Integer) As Task(Of List(Of TimeSheetBreak))
            Try
                Using ctx As AppDBContext = New AppDBContext
                    ' A time sheet with no breaks gives an empty list. The context is disposed
                    ' only after the awaited query completes.
                    Return Await ctx.TimeSheetBreaks.Where(Function(x) x.TimeSheetId = timeSheetId).ToListAsync
                End Using
            Catch ex As Exception
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetTimeSheetBreaks")
                ' Nothing on error, not an empty list, so callers must check before enumerating.
                Return Nothing
            End Try
        End Function


#End Region


#Region "Web Requests"


#End Region


    End Class

End Namespace
