' Records staff time-clock events in the database and reports each outcome as a plain return
' value. ClockIn inserts a TimeSheet row and ClockOut closes the user's open rows, and each then
' reads back the user's newest TimeSheetId. StartBreak and EndBreak open and close a
' TimeSheetBreak tied to a time sheet id, and DeleteShift removes a scheduled shift. EndBreak
' looks up the id that StartBreak returned, so a break must be started before it can be ended.
' Every method catches its own exceptions, logs them through WriteErrorLog, and returns 0 or False
' instead of throwing.
Imports LormeTia
Imports System.Data.Entity
Imports Microsoft.Win32
Imports PosExtensions.Comped
Imports Ported.FormsPort
Imports Microsoft.VisualBasic
Imports PosExtensions.Messaging
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports [Shared].Visual

Namespace TimeClock
Partial Public Class TimeClock
    ''' <summary>
    ''' Returns True once the delete statement runs, whether or not a matching shift existed, and
    ''' returns False only when an exception occurs.
    ''' </summary>
    Public Shared Async Function DeleteShift(shiftId As Integer) As Task(Of Boolean)
        Try
            Await mAdo.SqlExecuteAsync("Delete From ScheduleShifts Where ShiftId = " & shiftId)
            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Async Function StartBreak(timeSheetId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' The break start comes from the local machine clock (Now), not the database clock
                ' that ClockIn records through GetDate().
                Dim tsBreak As New TimeSheetBreak() With {.BreakStart = Now, .TimeSheetId = timeSheetId}
                db.TimeSheetBreaks.Add(tsBreak)
                Await db.SaveChangesAsync()
                ' SaveChangesAsync fills in BreakId after the insert, so the id is read only after
                ' the await. A result of 0 means the break was not saved.
                Return tsBreak.BreakId
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try


    End Function

    Public Shared Async Function EndBreak(timeSheetBreakId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' An id with no matching break leaves sheetBreak as Nothing, so the next line
                ' throws and the caller receives 0 from the catch block.
                Dim sheetBreak = Await db.TimeSheetBreaks.FirstOrDefaultAsync(Function(x) x.BreakId = timeSheetBreakId)
                sheetBreak.BreakEnd = Now
                Await db.SaveChangesAsync()
                Return sheetBreak.BreakId
            End Using


        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function ClockIn(userId As Integer, permissionMap As LormeTia.PermissionMapping) As Task(Of Integer)
        Try
            Dim newTimeSheetId As Integer = 0

            Dim sqlStr = "Insert Into TimeSheet (UserId,ShiftStart,PermissionId,PayType,HourlyPay, Archived) "
            ' Str always formats BasePay with a period as the decimal separator, so 12.5 becomes "
            ' 12.5" whatever the culture. The new sheet starts with Archived set to 0.
            sqlStr &= "VALUES (" & userId & ", GetDate(),  " & permissionMap.PermissionId & ", " & permissionMap.PayType & "," & Str(permissionMap.BasePay) & ", 0)"
            Await mAdo.SqlExecuteAsync(sqlStr)


            ' The new row's id is taken to be the user's highest TimeSheetId. If the reader
            ' returns no row, newTimeSheetId stays at 0.
            sqlStr = "Select Top 1 TimeSheetID From TimeSheet Where UserId = " & userId & " Order By TimeSheetId Desc"

            Using sqlConn As New SqlConnection(ConnectionString.ConnString(False))
                sqlConn.Open()
                Using sqlComm = New SqlCommand(sqlStr, sqlConn)

                    Using sheetRd = Await sqlComm.ExecuteReaderAsync()

                        While Await sheetRd.ReadAsync()

                            newTimeSheetId = Convert.ToInt32(sheetRd("TimeSheetId"))

                        End While

                        sqlComm.Dispose()
                        sheetRd.Close()

                        sqlConn.Close()
                        sqlConn.Dispose()
                    End Using
                End Using
            End Using

            Return newTimeSheetId
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Shared Async Function ClockOut(userId As Integer, bankAmount As Double) As Task(Of Integer)
        Try

            Dim newTimeSheetId As Integer = 0

            ' Closes every open sheet for the user in one statement, stamping the server time and
            ' the bank amount. Str formats the amount the same way as in ClockIn.
            Dim sqlStr = "Update TimeSheet Set ShiftEnd = GetDate(), EndBank = " + Str(bankAmount) + ", IsClockedOut = 1 Where (IsClockedOut = 0) And (UserId =  " + CStr(userId) + ")"

            Await mAdo.SqlExecuteAsync(sqlStr)

            ' The value returned is the user's highest TimeSheetId, not the number of rows the
            ' update changed.
            sqlStr = "Select Top 1 TimeSheetId From TimeSheet Where UserId = " & userId & " Order By TimeSheetId Desc"

            Using sqlConn As New SqlConnection(ConnectionString.ConnString(False))
                sqlConn.Open()
                Using sqlComm = New SqlCommand(sqlStr, sqlConn)

                    Using sheetRd = Await sqlComm.ExecuteReaderAsync()

                        While Await sheetRd.ReadAsync()

                            newTimeSheetId = Convert.ToInt32(sheetRd("TimeSheetId"))

                        End While

                        sqlComm.Dispose()
                        sheetRd.Close()

                        sqlConn.Close()
                        sqlConn.Dispose()
                    End Using
                End Using
            End Using

            Return newTimeSheetId

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
End Namespace
