' User and permission data operations: one reads every permission through AppDBContext, and the
' other two run SQL updates through mAdo.SqlExecuteAsync. Each of them logs failures to ErrorLog
' instead of throwing.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Partial Public Class _userAndPermissionsClasses

    Public Shared Async Function PermissionsListAll() As Task(Of IEnumerable(Of Permission))
        Try
            Using db As AppDBContext = New AppDBContext()
                ' The query is fully read into a list before the Using block disposes the context.
                ' If it fails, the caller gets an empty list.
                Return New List(Of Permission)(Await db.Permissions.OrderBy(Function(x) x.Permission1).ToListAsync())
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Permission)
        End Try
    End Function

    Public Shared Async Function SaveUserIButtonSn(userId As Integer, iButtonSn As String) As Task(Of Boolean)
        Try
            ' A Nothing serial becomes an empty string, and single quotes are doubled so the value
            ' stays inside the SQL string literal.
            Await mAdo.SqlExecuteAsync("Update Users Set iButtonSN = '" & If(iButtonSn, "").Replace("'", "''") & "' Where UserId = " & userId)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function TransferServer(userId As Integer, orderId As Integer) As Task
        Try
            ' Failures are only logged, so the caller cannot tell whether the ticket was
            ' reassigned.
            Await mAdo.SqlExecuteAsync("Update Tickets Set UserId = " & userId & " Where TicketId = " & orderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
