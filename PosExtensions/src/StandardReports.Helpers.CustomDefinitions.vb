' Saves edits to report definitions: one method stores a single definition's text through the
' entity context, the other writes button text and enabled flags for a list of rows through SQL.
' Both log any exception and return False rather than throwing.
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Partial Public Class StandardReports

    Public Shared Async Function UpdateCustomReportDefinition(reportDefinition As ReportDefinitionInfo) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                ' When no row has this ID the result is Nothing, so the next line throws; that is
                ' logged and returns False.
                Dim rd = Await db.ReportDefinitions.FirstOrDefaultAsync(Function(x) x.ReportDefinitionID = reportDefinition.ReportDefinitionID)
                rd.ReportDefinition1 = reportDefinition.ReportDefinition
                db.SaveChanges()
                Return True
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    Public Shared Async Function UpdateCustomReportDefinitions(reportDefinitionsList As List(Of ReportDefinitionInfo)) As Task(Of Boolean)
        Try
            ' An empty list returns True, and an exception stops the loop, skipping later rows.
            For Each rd In reportDefinitionsList
                ' Quotes are doubled to stay inside the literal; Math.Abs turns True (CInt gives
                ' -1) into 1, False into 0.
                Await mAdo.SqlExecuteAsync("Update ReportDefinitions Set " & _
                                           "ButtonText = '" & rd.ButtonText.ToString().Replace("'", "''") & "', " & _
                                           "IsEnabled=" & Math.Abs(CInt(rd.IsEnabled)).ToString() & " " & _
                                           "Where ReportDefinitionID=" & rd.ReportDefinitionID.ToString() & _
                                           String.Empty & _
                                           String.Empty & _
                                           String.Empty & _
                                           String.Empty)
            Next
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
