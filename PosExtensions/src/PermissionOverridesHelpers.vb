' Stores permission-override log entries and reads them back by time range; each call opens its
' own AppDBContext and, on error, logs it and returns False or Nothing instead of throwing.
Imports LormeTia
Imports SettingsHelpers

Public Class PermissionOverridesHelpers

    Public Shared Async Function SavePermissionOverridesLogEntry(permissionOverrideLogInfo As PermissionOverridesLogInfo) As Task(Of Boolean)
        Try
            Using context As New AppDBContext
                context.PermissionOverridesLog.Add(permissionOverrideLogInfo)
                Await context.SaveChangesAsync
                Return True
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Async Function GetPermissionsOverrideLog(startDate As DateTime, endDate As DateTime) As Task(Of IEnumerable(Of PermissionOverridesLogInfo))
        Call ErrorLog.WriteDebugLog("GetPermissionsOverrideLog called")
        Try

            Using context As New AppDBContext
                ' Both bounds are inclusive; ToList runs the query before the context is disposed.
                Return context.PermissionOverridesLog.Where(Function(x) x.TimeStamp >= startDate And x.TimeStamp <= endDate).ToList
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' Failure yields Nothing, not an empty list, so callers must check for it.
            Return Nothing
        End Try

    End Function

End Class
