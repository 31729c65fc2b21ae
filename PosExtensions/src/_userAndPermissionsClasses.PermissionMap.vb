' Reads a user's shift and time-clock settings and the permission mappings from the database. Each
' public method opens its own connection and runs one parameterised query. Column values pass
' through DbHelpers with a fallback value, so a DBNull never reaches the caller. Exceptions are
' written to ErrorLog and turned into a fallback result instead of being rethrown.
' PermissionMapListAll calls PermissionName once per row to fill in each mapping's display name
' through AppDBContext.
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports PosExtensions.Common

Partial Public Class _userAndPermissionsClasses

    Public Shared Async Function GetCurrentUserCashDrawerAssignment(userId As Integer) As Threading.Tasks.Task(Of Integer)

        ' Drawer 1 is returned when the user has no open shift, when CashDrawerId is null, and
        ' when the query fails.
        Dim output As Integer = 1

        Try
            Dim strSql As String = "Select CashDrawerId From TimeSheet Where UserId = @UserId And ShiftEnd IS NULL"
            Using cnn As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                cnn.Open()
                Dim cmd As SqlCommand = New SqlCommand(strSql, cnn)
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
                Dim r As SqlDataReader = Await cmd.ExecuteReaderAsync
                ' An open shift is a TimeSheet row whose ShiftEnd is NULL. If several match, the
                ' loop keeps the value from the last row read.
                Do While Await r.ReadAsync
                    output = DbHelpers.IntOrDefault(r("CashDrawerId"), 1)
                Loop
                cmd.Dispose() : r.Close() : cnn.Close() : cnn.Dispose()
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try

        Return output

    End Function

    Public Shared Async Function GetCurrentUserTimeClockMandatory(UserId As Integer) As Threading.Tasks.Task(Of Boolean)

        ' False is returned for an unknown user, a null TimeClockMandatory and any failure, so
        ' these cases cannot be told apart.
        Dim output As Boolean = False

        Try
            Dim strSql As String = "Select TimeClockMandatory From Users Where UserId = @UserId"
            Using cnn As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                cnn.Open()
                Dim cmd As SqlCommand = New SqlCommand(strSql, cnn)
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
                Dim r As SqlDataReader = Await cmd.ExecuteReaderAsync
                Do While Await r.ReadAsync
                    output = DbHelpers.BoolOrDefault(r("TimeClockMandatory"), False)
                Loop
                cmd.Dispose() : r.Close() : cnn.Close() : cnn.Dispose()
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

        Return output

    End Function

    Private Shared Async Function PermissionName(permissionId As Integer) As Threading.Tasks.Task(Of String)

        Try
            Using db As New AppDBContext
                ' DefaultIfEmpty supplies the error text when no permission has this id. A missing
                ' id therefore gives the same string as an exception.
                Return Await db.Permissions.Where(Function(x) x.PermissionId = permissionId).Select(Function(x) x.Permission1).DefaultIfEmpty("Permission Name Error").FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "Permission Name Error"
        End Try

    End Function

    Public Shared Async Function PermissionMapListAll(Optional userId As Integer = 0) As Threading.Tasks.Task(Of IEnumerable(Of PermissionMapping))

        Try

            Dim list As New List(Of PermissionMapping)
            Dim tmpItem As PermissionMapping

            Dim strSql As String = "Select * From PermissionMapping"
            If userId > 0 Then strSql = strSql & " Where UserId = @UserId"
            Using cnn As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                cnn.Open()
                Dim cmd As SqlCommand = New SqlCommand(strSql, cnn)
                If userId > 0 Then cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
                Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
                Do While Await rdr.ReadAsync
                    tmpItem = New PermissionMapping
                    With tmpItem
                        .PermissionMapId = DbHelpers.IntOrDefault(rdr("PermissionMapId"), 0)
                        .UserId = DbHelpers.IntOrDefault(rdr("UserId"), 0)
                        .PermissionId = DbHelpers.IntOrDefault(rdr("PermissionId"), 0)
                        ' A null DefaultPermission becomes True, while the numeric columns fall
                        ' back to 0.
                        .DefaultPermission = DbHelpers.BoolOrDefault(rdr("DefaultPermission"), True)
                        .BasePay = DbHelpers.DoubleOrDefault(rdr("BasePay"), 0)
                        .PayType = DbHelpers.IntOrDefault(rdr("PayType"), 0)
                        .Salary = DbHelpers.DoubleOrDefault(rdr("Salary"), 0)
                        ' Each row awaits its own context query for the name, so listing 10
                        ' mappings runs 11 queries in all.
                        .PermissionName = Await PermissionName(.PermissionId)
                    End With
                    list.Add(tmpItem)
                Loop
                cmd.Dispose() : rdr.Close() : cnn.Close() : cnn.Dispose()
                Return list
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure callers get Nothing rather than an empty list, so they must test for it
            ' before enumerating.
            Return Nothing
        End Try

    End Function

End Class
