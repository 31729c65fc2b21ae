' Copies existing schedule entries into coming weeks, counted from today. CopySchedule reads the
' Schedule rows in a date range, optionally filtered by permission and user, and passes each row
' to InsertNewEntry. InsertNewEntry repeats that row once for each of SelectedRange weeks. For
' each copy, GetNewScheduleDate moves the entry onto the same weekday in a later week,
' CheckScheduleConflict may skip it when the user already has entries that day, and
' GetHourlyPayFromPermissionIdAndUserId supplies the pay rate stored with the new row.
' CheckScheduleConflict and the pay lookup open their own connections, so they run while
' CopySchedule's reader is still open.
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Public Class ScheduleCopy

    ''' <summary>
    ''' Returns -2 when the range has no matching rows, 0 after every row has been processed, and -1
    ''' when an exception is caught and logged. Failures inside InsertNewEntry are logged there and
    ''' do not change this result.
    ''' </summary>
    Public Shared Async Function CopySchedule(StartDate As Date, EndDate As Date,
                                              PermissionId As Integer, UserId As Integer, SelectedRange As Integer) As Task(Of Integer)
        Try
            Dim Sql As String = ""

            'Copy Schedule Entries
            Sql = "Select * From Schedule Where SchDate Between @StartDate And @EndDate"

            ' A value of zero or less means no filter. Both parameters are still added to the
            ' command below, even when the SQL does not reference them.
            If PermissionId > 0 Then
                Sql &= " And PermissionId = @PermissionId"
            End If

            If UserId > 0 Then
                Sql &= " And UserId = @UserId"
            End If
            ' Rows are processed in ShiftId order, so copies are inserted shift by shift rather
            ' than by date.
            Sql &= " Order By ShiftId Asc"

            Using con As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                con.Open()

                Using com As New SqlClient.SqlCommand(Sql, con)
                    com.Parameters.AddWithValue("@StartDate", DateTimeHelpers.StandardDate(StartDate))
                    com.Parameters.AddWithValue("@EndDate", DateTimeHelpers.StandardDate(EndDate))
                    com.Parameters.AddWithValue("@PermissionId", PermissionId)
                    com.Parameters.AddWithValue("@UserId", UserId)
                    Using rs As SqlClient.SqlDataReader = Await com.ExecuteReaderAsync

                        ' An empty range returns -2 rather than 0, which separates it from a copy
                        ' that actually ran.
                        If Not rs.HasRows Then
                            com.Dispose()
                            rs.Close()
                            con.Close()
                            con.Dispose()

                            Return -2
                        End If

                        Do While Await rs.ReadAsync
                            ' Each source row is awaited in turn, so all the weeks of one entry
                            ' are written before the next row is read.
                            Await InsertNewEntry(rs("UserId"), rs("SchDate"), rs("ShiftId"), rs("PermissionId"), SelectedRange)
                        Loop
                        com.Dispose()
                        rs.Close()
                        con.Close()
                        con.Dispose()

                        Return 0
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes up to selectedRange copies of one entry, at week offsets 1 through selectedRange. A
    ''' selectedRange of zero or less writes nothing. Any exception, including one rethrown by the
    ''' pay lookup, is logged and ends the loop for this entry only.
    ''' </summary>
    Private Shared Async Function InsertNewEntry(userId As Integer,
                                                 schDate As Date,
                                                 shiftId As Integer,
                                                 permissionId As Integer,
                                                 selectedRange As Integer) As Task
        Try
            Dim NewSchDate As Date

            '19934 - Change to 1 (and remove the +1) to have it copy another week after next, etc.... But the end result
            '  will be the same # of entries as the original was
            For i As Integer = 1 To selectedRange Step 1
                ' For example, a selectedRange of 2 gives i = 1 and 2, so the entry lands one week
                ' and then two weeks after the current week.
                NewSchDate = Await GetNewScheduleDate(schDate, i)

                'Check the schedule to ensure that there is no entry the same as this.
                If Await CheckScheduleConflict(userId, NewSchDate, shiftId) Then
                    Continue For
                End If

                Dim Sql As String
                ' Notes is stored empty. HourlyPay comes from the permission mapping at copy time,
                ' not from the source row.
                Sql = "Insert Into Schedule(UserId, SchDate, ShiftId, PermissionId,Notes,HourlyPay) Values (" &
                userId & ", '" & DateTimeHelpers.StandardDate(NewSchDate) & "', " & shiftId & ", " & permissionId & ", '', " &
                Await GetHourlyPayFromPermissionIdAndUserId(permissionId, userId) & ")"

                Await mAdo.SqlExecuteAsync(Sql)
            Next
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses only the weekday and time of oldSchDate. It takes the week-start date computed from
    ''' today and the business week start day, walks forward at most six days to the matching
    ''' weekday, then adds weekOffset weeks. Example: the week starts on a Monday and the original
    ''' entry is on a Wednesday at 09:30. The loop stops at i = 2, giving this week's Wednesday, and
    ''' a weekOffset of 1 gives the following Wednesday at 09:30. On error it logs and returns the
    ''' default Date value.
    ''' </summary>
    Private Shared Async Function GetNewScheduleDate(oldSchDate As Date, weekOffset As Integer) As Task(Of Date)
        Try
            '2.3.3.2 Change sub to use business week and not regular

            Dim ReturnDate As New Date

            Dim CurrentDate As Date = Now
            Dim CurrentSchDate As String

            Dim NewSchDate As Date
            Dim i As Integer

            CurrentSchDate = Now.ToShortDateString

            CurrentDate = Utilities.DateTimeHelpers.CalculateWeekStartingDate(CurrentSchDate,
                                                                              Await Utilities.DateTimeHelpers.BusinessWeekStartDay)
            For i = 0 To 6
                If Weekday(DateAdd("d", i, CurrentDate), FirstDayOfWeek.Sunday) = Weekday(oldSchDate, FirstDayOfWeek.Sunday) Then
                    CurrentDate = DateAdd("d", i, CurrentDate)
                    Exit For
                End If
            Next i

            NewSchDate = DateAdd("ww", weekOffset, CurrentDate)

            ' The day comes from the computed week and the hour and minute from the original
            ' entry. Seconds are always set to zero.
            ReturnDate = New Date(Year(NewSchDate), Month(NewSchDate), Day(NewSchDate),
                                 Hour(oldSchDate), Minute(oldSchDate), 0)

            Return ReturnDate

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return CDate(Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Runs the check only when the PreventOverlappingScheduleEntries setting is on; the setting
    ''' defaults to off. It then reads the user's entries from midnight of SchDate up to midnight of
    ''' the next day. It reports a conflict if ShiftOverlap returns true for any of those rows, and
    ''' it reads every row even after a match.
    ''' </summary>
    Private Shared Async Function CheckScheduleConflict(UserId As Integer, SchDate As Date, ShiftId As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = ""
            Dim con As SqlClient.SqlConnection
            Dim com As SqlClient.SqlCommand
            Dim rs As SqlClient.SqlDataReader
            Dim TestBool As Boolean = False

            If Not Await Utilities.MiscUtilities.GetBool("PreventOverlappingScheduleEntries", False) Then
                Return False
            End If

            sql = "Select * From Schedule Where UserId = @UserId And SchDate >= @SchDate And SchDate < @NextDate"

            con = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using con
                con.Open()

                com = New SqlClient.SqlCommand(sql, con)
                Using com
                    com.Parameters.AddWithValue("@UserId", UserId)
                    ' Passing the short date string drops the time of day, so the window covers
                    ' the whole calendar day.
                    com.Parameters.AddWithValue("@SchDate", Utilities.DateTimeHelpers.StandardDate(SchDate.ToShortDateString))
                    com.Parameters.AddWithValue("@NextDate", Utilities.DateTimeHelpers.StandardDate(SchDate.AddDays(1).ToShortDateString))
                    rs = Await com.ExecuteReaderAsync
                    Using rs

                        If Not rs.HasRows Then
                            com.Dispose()
                            rs.Close()
                            con.Close()
                            con.Dispose()

                            Return False
                        End If

                        Do While Await rs.ReadAsync
                            If Await ShiftOverlap(ShiftId, rs("ShiftId")) Then TestBool = True
                        Loop
                        com.Dispose()
                        rs.Close()
                        con.Close()
                        con.Dispose()

                        Return TestBool
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Shared Async Function ShiftOverlap(CurrentShiftId As Integer, NewShiftId As Integer) As Task(Of Boolean)
        Try
            'Just block any other entries for this day. This will cover all scenarios of overlap. Don't allow any other shifts
            '  for this person during this day.

            Return False
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 0.0 when no mapping row exists or BasePay is null. If several rows match, the last
    ''' non-null value read wins. Unlike the other helpers, it rethrows after logging, so the error
    ''' reaches the handler in InsertNewEntry.
    ''' </summary>
    Private Shared Async Function GetHourlyPayFromPermissionIdAndUserId(PermissionId As Integer, UserId As Integer) As Task(Of Double)
        Try
            'Get the PayRate for this permission/User
            Dim sql As String = ""
            Dim con As SqlClient.SqlConnection
            Dim com As SqlClient.SqlCommand
            Dim rs As SqlClient.SqlDataReader

            Dim BasePay As Double = 0.0

            sql = "Select BasePay From PermissionMapping Where PermissionId=@PermissionId" &
                    " And UserId=@UserId"

            con = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using con
                con.Open()

                com = New SqlClient.SqlCommand(sql, con)
                com.Parameters.AddWithValue("@PermissionId", PermissionId)
                com.Parameters.AddWithValue("@UserId", UserId)
                rs = Await com.ExecuteReaderAsync

                Do While Await rs.ReadAsync
                    If Not Common.DbHelpers.IsDBNullStd(rs("BasePay")) Then
                        BasePay = rs("BasePay")
                    End If
                Loop
                com.Dispose()
                rs.Close()
                con.Close()
                con.Dispose()
            End Using

            Return BasePay
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Throw
        End Try
    End Function

End Class
