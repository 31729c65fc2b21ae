' Loads time-sheet rows whose shift starts inside a date window and turns each into a TimeSheet
' carrying display strings for an editor list. The one shared function first awaits
' UpdateTimeSheetLabor with the overtime thresholds and rates. It then builds the query text, adds
' optional permission, user and open-shift filters plus an ordering, runs it and maps each row.
' Any exception is logged and the caller receives Nothing rather than an empty list.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace TimeClock
Partial Public Class TimeClock

    Public Shared Async Function TimeSheetEditorData(permissionsList As List(Of Permission), usersList As List(Of User), selectedOrderBy As DescriptionIntegerValuePair,
                                                     startDate As Date, endDate As Date, businessDayStartTime As Date, overtimeHours1 As Double, overtimeHoursRate1 As Double,
                                                     overtimeHours2 As Double, overtimeHoursRate2 As Double, permissionId As Integer, userId As Integer, openShiftsOnly As Boolean,
                                                     hoursText As String, clockInText As String, clockOutText As String, stillClockedInText As String, laborCostText As String, cashTipsText As String) As Task(Of IEnumerable(Of TimeSheet))

        Try

            Dim timeSheetList As New List(Of TimeSheet)
            ' Both window bounds come from DateTimeHelpers using the business-day start time, and
            ' are passed to the query as string parameters.
            Dim newStartDate As String = DateTimeHelpers.CalculateStartTime(startDate, businessDayStartTime)
            Dim newEndDate As String = DateTimeHelpers.CalculateEndTime(endDate, businessDayStartTime)

            ' Awaited before the select, so whatever it writes to the table is in place when the
            ' rows are read below.
            Await UpdateTimeSheetLabor(0, overtimeHours1, overtimeHoursRate1, overtimeHours2, overtimeHoursRate2)

            Dim selectSql As String

            ' The text is first written with DateDiff('n', ...) and IsNull(...) forms and then
            ' rewritten by the Replace calls that follow. Replace matches exact substrings, so the
            ' edits here and the Replace calls must change together.
            selectSql = "Select UserId, PermissionId, DateDiff('n',[ShiftStart],[ShiftEnd])/60 AS ShiftHours, "
            selectSql += "ShiftStart, ShiftEnd, GratuitiesCash, GratuitiesNonCash, "
            selectSql += "OTHours1, OTHours2, LaborCost, ThirdPartyId, "
            selectSql += "UseBank, StartBank, EndBank, HouseBank, TimeSheetID  "
            selectSql += "FROM TimeSheet Where ShiftStart between @StartDate And @EndDate "

            ' Casting the minute count to float keeps fractional hours: a 90-minute shift gives
            ' 1.5, where integer division by 60 would give 1.
            selectSql = selectSql.Replace("DateDiff('n',[ShiftStart],[ShiftEnd])/60 AS ShiftHours", "cast(DateDiff(""mi"",[ShiftStart],[ShiftEnd]) as float)/60 AS ShiftHours")

            ' A value of 0 for permissionId or userId means no filter. Non-zero values are
            ' appended as literal integers, not parameters.
            If permissionId <> 0 Then selectSql += " And PermissionId = " & permissionId
            If userId <> 0 Then selectSql += " And UserId = " & userId
            ' This is rewritten to "[ShiftEnd] Is Null" below, so it only selects shifts with no
            ' clock-out time.
            If openShiftsOnly Then selectSql += " And IsNull([ShiftEnd]) "
            ' The ordering text is appended before the Replace calls, so it is rewritten the same
            ' way as the rest of the query.
            selectSql += OrderBySql(selectedOrderBy)

            selectSql = selectSql.Replace("DateValue", "")
            selectSql = selectSql.Replace("IsNull([ShiftEnd])", "[ShiftEnd] Is Null")
            selectSql = selectSql.Replace("'n'", """n""")
            selectSql = selectSql.Replace("DateValue", "")

            Using conn1 As New SqlConnection(ConnectionString.ConnString(False))
                conn1.Open()
                Dim cmd As New SqlCommand(selectSql, conn1)
                cmd.Parameters.AddWithValue("@StartDate", newStartDate)
                cmd.Parameters.AddWithValue("@EndDate", newEndDate)
                Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                    While Await reader.ReadAsync()
                        Dim timeSheet As New TimeSheet
                        timeSheet.UserId = Convert.ToInt32(reader("UserId"))
                        timeSheet.TimeSheetID = Convert.ToInt32(reader("TimeSheetID"))
                        timeSheet.PermissionId = Convert.ToInt32(reader("PermissionId"))
                        timeSheet.ShiftStart = Convert.ToDateTime(reader("ShiftStart"))
                        timeSheet.GratuitiesCash = Convert.ToDouble(reader("GratuitiesCash"))
                        timeSheet.GratuitiesNonCash = Convert.ToDouble(reader("GratuitiesNonCash"))
                        timeSheet.UseBank = Convert.ToBoolean(reader("UseBank"))
                        timeSheet.StartBank = Convert.ToDouble(reader("StartBank"))
                        timeSheet.EndBank = Convert.ToDouble(reader("EndBank"))
                        timeSheet.HouseBank = Convert.ToBoolean(reader("HouseBank"))
                        timeSheet.LaborCost = Convert.ToDouble(reader("LaborCost"))
                        timeSheet.ThirdPartyId = DbHelpers.StringOrDefault(reader("ThirdPartyId"))
                        timeSheet.OTHours1 = Convert.ToDouble(reader("OTHours1"))
                        timeSheet.OTHours2 = Convert.ToDouble(reader("OTHours2"))
                        ' For an open shift, ShiftEnd is DBNull and Now is used, so the duration
                        ' shows the time elapsed so far. For example, an 8:00 start read at 11:30
                        ' gives 210 / 60, shown as "3.50" followed by hoursText.
                        timeSheet.DurationText = FormatNumber(DateDiff("n", Convert.ToDateTime(reader("ShiftStart")), If(Not DbHelpers.IsDBNullStd(reader("ShiftEnd")), Convert.ToDateTime(reader("ShiftEnd")), Now)) / 60, 2) & " " & hoursText
                        timeSheet.ClockInText = clockInText & ":   " & Convert.ToDateTime(timeSheet.ShiftStart).ToShortDateString & " " & Convert.ToDateTime(timeSheet.ShiftStart).ToShortTimeString
                        ' The clock-out text is built from the raw column rather than the ShiftEnd
                        ' property. The property is filled on the next line with ShiftStart as its
                        ' fallback.
                        timeSheet.ClockOutText = If(DbHelpers.IsDBNullStd(reader("ShiftEnd")), stillClockedInText, clockOutText & ": " & Convert.ToDateTime(reader("ShiftEnd")).ToShortDateString & " " & Convert.ToDateTime(reader("ShiftEnd")).ToShortTimeString)
                        timeSheet.ShiftEnd = DbHelpers.DateOrDefault(reader("ShiftEnd"), CDate(timeSheet.ShiftStart))
                        ' If no permission matches, FirstOrDefault yields Nothing, which & treats
                        ' as empty. The text then starts with a space before the duration.
                        timeSheet.PermissionText = permissionsList.Where(Function(x) x.PermissionId = timeSheet.PermissionId).Select(Function(x) x.Permission1).FirstOrDefault & " " & timeSheet.DurationText
                        timeSheet.LaborCostText = laborCostText & ": " & FormatCurrency(timeSheet.LaborCost)
                        timeSheet.CashTipsText = cashTipsText & ": " & FormatCurrency(timeSheet.GratuitiesCash)
                        ' This stays Nothing when usersList has no entry for the row's UserId.
                        timeSheet.UserNameText = usersList.Where(Function(xx) xx.UserId = timeSheet.UserId).Select(Function(xx) xx.FullNameLastFirst).FirstOrDefault
                        timeSheetList.Add(timeSheet)
                    End While

                    cmd.Dispose()
                    reader.Close()
                    conn1.Close()
                    conn1.Dispose()
                End Using
            End Using

            Return timeSheetList

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
End Namespace
