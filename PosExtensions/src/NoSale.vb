' Adds one no-sale log entry to the database through a short-lived context and returns its id as
' read after saving.
Imports SettingsHelpers
Imports LormeTia
Public Class NoSale

    Public Shared Async Function SaveNoSaleLogEntry(noSaleLog As NoSaleLog) As Task(Of Integer)
        Try
            Using _DBContext As New AppDBContext
                _DBContext.NoSaleLogs.Add(noSaleLog)
                Await _DBContext.SaveChangesAsync
                Return noSaleLog.NoSaleLogId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveNoSaleLogEntry")
            ' Nothing becomes 0 for Integer, so callers get 0 when the save fails and is logged.
            Return Nothing
        End Try
    End Function

End Class
