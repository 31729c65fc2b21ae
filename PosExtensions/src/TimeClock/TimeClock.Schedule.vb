' Schedule rows are read for the schedule screen, and single entries are loaded, saved and
' deleted. ScheduleData builds a filtered SQL query over a time window, turns each row into a
' display Schedule plus a grid update record in the same order, and totals hours and labor cost.
' The other methods work on one row chosen by ScheduleId. Each method catches its own exceptions,
' logs them and returns Nothing, 0 or False instead of throwing.
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Utilities.DateTimeHelpers

Namespace TimeClock
Partial Public Class TimeClock

#Region "Schedule Screen /POS Operations"
	Public Shared Async Function ScheduleData(ByVal startDate As Date, ByVal endDate As Date, _
											  ByVal businessDayStartTime As Date, ByVal queryDateMode As Integer, _
											  ByVal txtLaborCost As String, _
											  ByVal userId As Integer, _
											  ByVal permissionId As Integer, _
											  ByVal isCalendarMode As Boolean, _
											  ByVal usersList As List(Of User), _
											  ByVal permissionsList As List(Of Permission), ByVal shiftNotFoundText As String) _
													As Task(Of ScheduleEditorInfo)

		Try
			Dim startTime = String.Empty
			Dim endTime = String.Empty
			Dim tmpText = String.Empty
			Dim result As New ScheduleEditorInfo
			'calculate the dates for the query
			startTime = CalculateStartTime(startDate, If(queryDateMode = 0, businessDayStartTime, New Date(2019, 1, 1)))
			endTime = CalculateEndTime(endDate, If(queryDateMode = 0, businessDayStartTime, New Date(2019, 1, 1)))

			result.SchedulePerUserShiftCount = New List(Of SchedulePerUserShiftCountInfo)()
			result.ScheduleGridUpdateList = New List(Of ScheduleGridUpdateInfo)
			result.ScheduleList = New List(Of Schedule)

			' A schedule matches only if both its start and its end fall inside the window, so
			' shifts that cross either edge are left out.
			Dim sqlTx = "Select * From Schedule Where StartTime >= @StartTime And EndTime <= @EndTime "
			' The user filter is added only outside calendar mode and only for a positive userId;
			' the permission filter only for a positive permissionId.
			If Not isCalendarMode Then
				If userId > 0 Then
					sqlTx &= " And Schedule.UserId = @UserId"
				End If
			End If

			If permissionId > 0 Then
				sqlTx &= " And Schedule.PermissionId = @PermissionId"
			End If

			' Sorting by SchDate then ScheduleId keeps ScheduleList and ScheduleGridUpdateList in
			' the same order.
			sqlTx &= " Order By SchDate, ScheduleId"

			Dim cn As SqlConnection = New SqlConnection(ConnString(False))
			cn.Open()
			Dim cmd As New SqlCommand(sqlTx, cn)
			cmd.Parameters.AddWithValue("@StartTime", startTime)
			cmd.Parameters.AddWithValue("@EndTime", endTime)
			cmd.Parameters.AddWithValue("@UserId", userId)
			cmd.Parameters.AddWithValue("@PermissionId", permissionId)
			Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
			Dim tmpHourlyPay As Double = 0.0
			Dim totalHourlyPay As Double = 0.0
			Dim totalDuration As Double = 0.0
			While Await reader.ReadAsync()
				InsertScheduleCountRecord(result.SchedulePerUserShiftCount, Convert.ToInt32(reader("UserId")), Convert.ToDateTime(reader("SchDate")))
				Dim schItem As New ScheduleGridUpdateInfo()
				schItem.UserId = IntOrDefault(reader("UserId"), 0)
				schItem.ScheduleDate = DateOrDefault(reader("SchDate"), Now)
				schItem.ScheduleId = IntOrDefault(reader("ScheduleId"), 0)
				schItem.ShiftId = IntOrDefault(reader("ShiftId"), 0)
				schItem.PermissionId = IntOrDefault(reader("PermissionId"), 0)
				Dim tmpSch = New Schedule
				tmpSch.UserId = IntOrDefault(reader("UserId"), 0)
				' UserNameText stays Nothing when no user in usersList has this UserId.
				tmpSch.UserNameText = usersList.Where(Function(x) x.UserId = tmpSch.UserId) _
					.Select(Function(x) x.FullNameLastFirst).FirstOrDefault()
				tmpSch.SchDate = DateOrDefault(reader("SchDate"), Now)
				tmpSch.StartTime = DateOrDefault(reader("StartTime"), Now)
				tmpSch.EndTime = DateOrDefault(reader("EndTime"), Now)
				tmpSch.HourlyPay = DoubleOrDefault(reader("HourlyPay"), 0)
				' Whole minutes between start and end are divided by 60 and formatted to two
				' decimals, e.g. 9:00 to 17:30 gives 510 minutes, 8.5, text "8.50".
				Dim durationText = FormatNumber(DateAndTime.DateDiff(DateInterval.Minute, tmpSch.StartTime.GetValueOrDefault(), tmpSch.EndTime.GetValueOrDefault()) / 60, 2)
				tmpSch.ShiftDurationText = durationText & " hrs"
				' The formatted text is converted back to a number, so pay uses the rounded hours,
				' e.g. 12 × 8.50 = 102.
				tmpHourlyPay = tmpSch.HourlyPay.GetValueOrDefault() * durationText
				schItem.LaborCost = tmpHourlyPay
				totalHourlyPay += tmpHourlyPay
				totalDuration += durationText
				' The rate and total are appended only when the shift cost is above zero;
				' otherwise the text is just the hours.
				tmpSch.LaborCostText = tmpSch.ShiftDurationText & If(tmpHourlyPay > 0, " x " & FormatCurrency(tmpSch.HourlyPay) & "/hr = " & FormatCurrency(tmpHourlyPay), "")
				tmpSch.ScheduleId = IntOrDefault(reader("ScheduleId"), 0)
				tmpSch.ShiftId = 0
				tmpSch.PermissionId = IntOrDefault(reader("PermissionId"), 0)
				' PermissionText stays Nothing when no permission in permissionsList has this
				' PermissionId.
				tmpSch.PermissionText = permissionsList.Where(Function(x) x.PermissionId = tmpSch.PermissionId) _
												.Select(Function(x) x.Permission1).FirstOrDefault()
				tmpSch.ShiftDescriptionText = tmpText
				tmpSch.Notes = StringOrDefault(reader("Notes"), "")

				result.ScheduleList.Add(tmpSch)
				result.ScheduleGridUpdateList.Add(schItem)
			End While

			cmd.Dispose()
			reader.Close()

			cn.Close()
			cn.Dispose()

			' The totals are sums of the per-row rounded hours and costs.
			result.TotalHours = totalDuration
			result.LaborCost = totalHourlyPay

			Return result

		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try

	End Function

	Public Shared Async Function ScheduleEntry(ByVal scheduleId As Integer) As Task(Of Schedule)
		Try
			Using appDbContext = New AppDBContext()
				' Nothing comes back when no row has this ScheduleId.
				Return Await appDbContext.Schedules.FirstOrDefaultAsync(Function(x) x.ScheduleId = scheduleId)
			End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try
	End Function

	Public Shared Async Function SaveScheduleEntry(ByVal schedule As Schedule) As Task(Of Integer)
		Try
			Using appDbContext = New AppDBContext()
				' A ScheduleId of 0 marks a new entry to insert; any other value attaches the
				' object as Modified, so all its columns are written.
				If schedule.ScheduleId = 0 Then
					appDbContext.Schedules.Add(schedule)
				Else
					appDbContext.Entry(schedule).State = EntityState.Modified
				End If
				Await appDbContext.SaveChangesAsync()

				' For an insert, this is the key Entity Framework writes back after saving when
				' the database generates it.
				Return schedule.ScheduleId
			End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			' 0 signals failure, the same value that marks an unsaved entry.
			Return 0
		End Try
	End Function

	Public Shared Async Function DeleteScheduleEntry(ByVal scheduleId As Integer) As Task(Of Boolean)
		Try
			' True means only that no exception occurred, even if no row had this id.
			Await mAdo.SqlExecuteAsync("Delete From Schedule Where ScheduleId = " & scheduleId)
			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function
#End Region


End Class
End Namespace
