' Counts the enabled report definitions through the Entity Framework context. If anything throws,
' it logs the exception and returns zero.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers

Public Class CustomReports

    Public Shared Async Function CustomReportsCount() As Task(Of Integer)
        Try
            Using db = New AppDBContext
                Return Await db.ReportDefinitions.Where(Function(x) x.IsEnabled).CountAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
