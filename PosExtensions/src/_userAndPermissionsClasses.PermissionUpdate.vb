' Reads and writes employee and permission data, mostly through an Entity Framework context and,
' for the open-shift lookup, a raw SQL query. Each method catches any exception, logs it and
' returns Nothing or 0, so callers must treat those values as failure. CurrentUserPermissionId
' falls back to DefaultUserPermissionId when no open shift gives a positive id.
Imports LormeTia
Imports System.Data.Entity

Partial Public Class _userAndPermissionsClasses

    Public Shared Async Function GetDeleteEmployeeInfo(userId As Integer) As Task(Of DeleteEmployeeInfo)
        Try
            Dim returnInfo As DeleteEmployeeInfo = Nothing

            Using dbContext = New AppDBContext
                returnInfo = New DeleteEmployeeInfo
                returnInfo.UserId = userId
                ' DefaultIfEmpty("") gives an empty string for an unknown user, so Trim below
                ' turns "" & " " & "Smith" into "Smith", and an unknown user into "".
                Dim userFirstName As String = Await dbContext.Users.Where(Function(x) x.UserId = userId).Select(Function(x) x.FirstName).DefaultIfEmpty("").FirstOrDefaultAsync()
                Dim userLastName As String = Await dbContext.Users.Where(Function(x) x.UserId = userId).Select(Function(x) x.LastName).DefaultIfEmpty("").FirstOrDefaultAsync()
                returnInfo.Name = Trim(userFirstName & " " & userLastName)
                ' Each count is the number of rows in that table holding this user id. An unknown
                ' id gives zero everywhere.
                returnInfo.TimeSheetCount = Await dbContext.TimeSheet.Where(Function(x) x.UserId = userId).CountAsync
                returnInfo.EmployeeActionsLogCount = Await dbContext.EmployeeActionsLog.Where(Function(x) x.UserId = userId).CountAsync
                returnInfo.OrdersCount = Await dbContext.Tickets.Where(Function(x) x.UserId = userId).CountAsync
                returnInfo.TransactionsCount = Await dbContext.Transactions.Where(Function(x) x.UserId = userId).CountAsync
                Return returnInfo
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function CurrentUserPermissionId(currentUserId As Integer) As Task(Of Integer)
        Try

            Dim sqlStmt As String = String.Empty
            Dim permissionId As Integer = 0

            ' ShiftEnd Is Null picks shifts still open. If several rows match, the loop below
            ' keeps the last one read. If none match, permissionId stays 0.
            sqlStmt = "Select PermissionId From TimeSheet Where ShiftEnd Is Null and UserId = @UserId"

            Dim conn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            conn.Open()
            Dim cmd As New SqlClient.SqlCommand(sqlStmt, conn)
            cmd.Parameters.AddWithValue("@UserId", currentUserId)
            Dim dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            While Await dr.ReadAsync
                permissionId = PosExtensions.Common.DbHelpers.IntOrDefault(dr("PermissionId"))
            End While
            cmd.Dispose()
            dr.Close()
            conn.Close()
            conn.Dispose()

            ' A value of 0 or less means no open shift supplied a usable id, so the user's default
            ' permission is used instead.
            If permissionId <= 0 Then
                permissionId = Await DefaultUserPermissionId(currentUserId)
            End If

            Return permissionId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdatePermission(permission As Permission) As Task(Of Integer)
        Try
            Using dbContext = New AppDBContext
                ' PermissionId 0 marks a new row to insert. Any other id attaches the object as
                ' modified, so all its columns are written back.
                If permission.PermissionId = 0 Then
                    dbContext.Permissions.Add(permission)
                Else
                    dbContext.Entry(permission).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                ' Returns the id held on the entity after saving. The catch below returns 0 on any
                ' failure.
                Return permission.PermissionId
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
