' Writes one debug log entry, or reads all entries newest first by Id. Each call uses its own
' short-lived AppDBContext, and any error is logged and swallowed.
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Data.Entity
Public Class DebugLog
    Public Shared Async Function SaveDebugLog(debugLogInfo As DebugLogInfo) As Task(Of Integer)
        Try
            Using _context As AppDBContext = New AppDBContext()
                _context.DebugLog.Add(debugLogInfo)
                Return Await _context.SaveChangesAsync()
            End Using
        Catch ex As Exception
            ' False converts to 0 for the Integer result, so a failed save looks like zero rows
            ' written.
            WriteErrorLog(ex) : Return False
        End Try
    End Function
    Public Shared Async Function GetDebugLog() As Task(Of IEnumerable(Of DebugLogInfo))
        Try
            Using _context As AppDBContext = New AppDBContext()
                Return Await _context.DebugLog.OrderByDescending(Function(x) x.Id).ToListAsync
            End Using
        Catch ex As Exception
            WriteErrorLog(ex) : Return Nothing
        End Try
    End Function
End Class
