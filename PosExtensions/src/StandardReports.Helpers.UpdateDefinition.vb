' Overwrites the stored definition text of one ReportDefinitions row, logging any failure instead
' of raising it to the caller.
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports PosExtensions.ErrorHandler

Partial Public Class StandardReports

    Public Shared Async Function UpdateReportDefinition(reportDefinitionId As Integer, reportDefinition As String) As Task
        Try
            ' Single quotes are doubled so the text stays inside one SQL string literal.
            Dim affectedRows = Await mAdo.SqlExecuteAsync("Update ReportDefinitions Set ReportDefinition='" & Replace(reportDefinition, "'", "''") & "' Where ReportDefinitionID=" & reportDefinitionId.ToString)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
