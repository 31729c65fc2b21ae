' Three shared async lookups for the TimeClock class, each opening its own SqlConnection from
' ConnectionString.ConnString(False) and reading the results with an async SqlDataReader. One
' copies a TimeSheet row onto a TimeSheet object, one counts a user's open tickets, and one adds a
' PermissionMapping row and then reads back its id. The methods share no state and need no call
' order. On any exception each one logs through ErrorLog.WriteErrorLog and returns a fallback
' value instead of throwing.
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports LormeTia
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Namespace TimeClock
Partial Public Class TimeClock

    ''' <summary>Loads a record from the TimeSheet table by its id</summary>
    Public Shared Async Function GetTimeSheetRecord(timeSheetId As Integer) As Task(Of TimeSheet)
        Try
            ' The object is created before the query runs, so an id that matches no row returns a
            ' TimeSheet with default property values, not Nothing.
            Dim tm As New TimeSheet
            Dim strSql As String
            strSql = "Select * From TimeSheet Where TimeSheetID = @TimeSheetID"
            Using sqlCon As New SqlConnection(ConnectionString.ConnString(False))
                sqlCon.Open()
                Dim sqlComm As New SqlCommand(strSql, sqlCon)
                sqlComm.Parameters.AddWithValue("@TimeSheetID", timeSheetId)
                Using rst As SqlDataReader = Await sqlComm.ExecuteReaderAsync()
                    ' Each row read overwrites the same object, so if several rows matched, the
                    ' values of the last row read are kept.
                    While Await rst.ReadAsync
                        With tm
                            .TimeSheetID = DbHelpers.IntOrDefault(rst("TimeSheetID"), 0)
                            .UserId = DbHelpers.IntOrDefault(rst("UserId"), 0)
                            .PermissionId = DbHelpers.IntOrDefault(rst("PermissionId"), 0)
                            ' A null ShiftStart or ShiftEnd is read as the time of the lookup, not
                            ' as an empty date.
                            .ShiftStart = DbHelpers.DateOrDefault(rst("ShiftStart"), DateAndTime.Now)
                            .ShiftEnd = DbHelpers.DateOrDefault(rst("ShiftEnd"), DateAndTime.Now)
                            ' Unlike the other integer columns, a null CashDrawerId falls back to
                            ' 1 rather than 0.
                            .CashDrawerId = DbHelpers.IntOrDefault(rst("CashDrawerId"), 1)
                            .GratuitiesCash = DbHelpers.DoubleOrDefault(rst("GratuitiesCash"), 0)
                            .GratuitiesNonCash = DbHelpers.DoubleOrDefault(rst("GratuitiesNonCash"), 0)
                            .UseBank = DbHelpers.BoolOrDefault(rst("UseBank"), False)
                            .StartBank = DbHelpers.DoubleOrDefault(rst("StartBank"), 0)
                            .EndBank = DbHelpers.DoubleOrDefault(rst("EndBank"), 0)
                            .HouseBank = DbHelpers.BoolOrDefault(rst("HouseBank"), False)
                            .PayType = DbHelpers.IntOrDefault(rst("PayType"), 0)
                            .HourlyPay = DbHelpers.DoubleOrDefault(rst("HourlyPay"), 0)
                            .OTHours1 = DbHelpers.DoubleOrDefault(rst("OTHours1"), 0)
                            .OTHours2 = DbHelpers.DoubleOrDefault(rst("OTHours2"), 0)
                            .LaborCost = DbHelpers.DoubleOrDefault(rst("LaborCost"), 0)
                            .IsClockedOut = DbHelpers.BoolOrDefault(rst("IsClockedOut"), False)
                        End With
                    End While
                    sqlComm.Dispose()
                    rst.Close()
                End Using
                sqlCon.Close()
                sqlCon.Dispose()
                Return tm
            End Using
        Catch ex As Exception
            ' The caller gets an empty TimeSheet, the same result as an id that matches no row.
            ErrorLog.WriteErrorLog(ex)
            Return New TimeSheet
        End Try
    End Function


    Public Shared Async Function GetUserOpenOrdersCount(userId As Integer) As Task(Of Integer)
        Try
            Dim count As Integer = 0
            Dim strSql As String
            ' A ticket counts only if it is not voided, archived or settled. A delayed order
            ' counts only once its DelayOrderDateTime has passed on the database server's clock.
            ' For example, a delayed ticket due at 18:00 is left out at 17:59 and counted from
            ' 18:00.
            strSql = "Select Count(TicketId) As CountOfTicketId From Tickets Where Void=0 And Archived = 0 And Settled=0 And "
            strSql &= "(Tickets.DelayOrder = 0 Or (Tickets.DelayOrder<>0 And Tickets.DelayOrderDateTime<=GetDate())) And UserId = @UserId"
            Using sqlCon As New SqlConnection(ConnectionString.ConnString(False))
                sqlCon.Open()
                Dim sqlComm As New SqlCommand(strSql, sqlCon)
                sqlComm.Parameters.AddWithValue("@UserId", userId)
                Dim rst As SqlDataReader = Await sqlComm.ExecuteReaderAsync()
                While Await rst.ReadAsync
                    ' An aggregate COUNT returns exactly one row, so a user with no matching
                    ' tickets yields 0.
                    count = Convert.ToInt32(rst("CountOfTicketId"))
                End While
                sqlComm.Dispose()
                rst.Close()
                sqlCon.Close()
                sqlCon.Dispose()
                Return count
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function


    Public Shared Async Function InsertDefaultUserPermissionMap(userId As Integer) As Task(Of Integer)
        Try
            Dim userPermId As Integer = 0
            Dim strVal As String = userId.ToString
            Dim strSql As String

            ' The PermissionId comes from the numeric setting "ServerPermissionId", which defaults
            ' to 0. The insert runs through mAdo.SqlExecuteAsync, separately from the connection
            ' below, and is awaited so the row exists before it is read back.
            strSql = "Insert Into PermissionMapping (UserId, PermissionId) Values (" & strVal & ", " & Await MiscUtilities.GetNumeric("ServerPermissionId", 0) & ")"
            strVal = Nothing
            Await mAdo.SqlExecuteAsync(strSql)
            Using sqlCon As New SqlConnection(ConnectionString.ConnString(False))
                sqlCon.Open()
                ' The highest PermissionMapId for this user is taken as the id of the new row. If
                ' no row is found, userPermId stays 0.
                strSql = "Select Top 1 PermissionMapId From PermissionMapping Where UserId = @UserId Order By PermissionMapId Desc"
                Dim sqlComm As New SqlCommand(strSql, sqlCon)
                sqlComm.Parameters.AddWithValue("@UserId", userId)
                Dim rst As SqlDataReader = Await sqlComm.ExecuteReaderAsync()
                While Await rst.ReadAsync
                    userPermId = Convert.ToInt32(rst("PermissionMapId"))
                End While
                sqlComm.Dispose()
                rst.Close()
                sqlCon.Close()
                sqlCon.Dispose()
                Return userPermId
            End Using
        Catch ex As Exception
            ' A failure of either the insert or the read-back gives 0, the same value as finding
            ' no row.
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
End Namespace
