' Reads permission records, a user's default permission id, the cash drawer of a user's open shift
' and the time-clock flag, each through its own short-lived database context or SQL connection. No
' method shares state with another, so they can be called in any order. Every failure is logged,
' and the method then returns a fallback value instead of throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class _userAndPermissionsClasses

    Public Shared Async Function GetPermissionById(permissionId As Integer) As Task(Of Permission)
        Try
            Using Db = New AppDBContext
                ' Gives Nothing when no permission has this id, which is the same value a caught
                ' error gives.
                Return Await Db.Permissions.FirstOrDefaultAsync(Function(x) x.PermissionId = permissionId)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetNewPermission() As Task(Of Permission)
        Try
            Using Db = New AppDBContext
                ' Takes the row with the highest PermissionId, so it gives Nothing only on an
                ' empty table or an error.
                Return Await Db.Permissions.OrderByDescending(Function(x) x.PermissionId).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Picks the id from the user's PermissionMapping rows. A row marked default wins; otherwise
    ''' the first row read is used, and with no rows the result is 0.
    ''' </summary>
    Private Shared Async Function DefaultUserPermissionId(currentUserId As Integer) As Task(Of Integer)
        Try
            Dim SqlStatement = String.Empty
            Dim Reader As SqlDataReader
            Dim PermissionId As Integer = Nothing


            SqlStatement = "Select " + "DefaultPermission, PermissionId" _
                            + " From PermissionMapping Where UserId = @UserId"
            Using Conn As New SqlConnection(ConnectionString.ConnString)
                Conn.Open()
                Using Command As New SqlCommand(SqlStatement, Conn)
                    Command.Parameters.AddWithValue("@UserId", currentUserId)
                    Reader = Await Command.ExecuteReaderAsync
                    Do While Await Reader.ReadAsync
                        ' Keeps the first row's id as a fallback. Because Integer Nothing equals
                        ' 0, a first id of 0 lets the next row overwrite it, so rows
                        ' (False,5),(False,6) give 5.
                        If PermissionId = Nothing Then PermissionId = DbHelpers.IntOrDefault(Reader.Item("PermissionId"), 0)
                        ' A NULL DefaultPermission counts as default, so rows (False,5),(NULL,7)
                        ' give 7 and stop reading.
                        If DbHelpers.BoolOrDefault(Reader.Item("DefaultPermission"), True) = True Then
                            PermissionId = DbHelpers.IntOrDefault(Reader.Item("PermissionId"), 0)
                            Exit Do
                        End If
                    Loop
                    Command.Dispose()
                    Reader.Close()
                End Using
                Conn.Close()
                Conn.Dispose()
            End Using


            Return PermissionId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function UserCashDrawerAssignment(userId As Integer) As Task(Of Integer)
        Try
            Using Db = New AppDBContext
                ' Uses the drawer of a shift with no ShiftEnd. There is no ordering, so with
                ' several open shifts any one may be chosen, and drawer 1 is the result when none
                ' is open.
                Return Await Db.TimeSheet.Where(Function(x) x.UserId = userId AndAlso x.ShiftEnd Is Nothing).Select(Function(x) x.CashDrawerId).DefaultIfEmpty(1).FirstOrDefaultAsync()
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    Public Shared Async Function UserTimeClockMandatory(userId As Integer) As Task(Of Boolean)
        Try
            Using Db = New AppDBContext
                ' An unknown user yields False; a failure yields True, so a required clock-in is not skipped.
                Return Await Db.Users.Where(Function(x) x.UserId = userId).Select(Function(x) x.TimeClockMandatory).DefaultIfEmpty(False).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return True
        End Try
    End Function
End Class
