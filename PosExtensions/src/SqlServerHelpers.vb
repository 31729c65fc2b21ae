''' <summary>
''' Runs SQL Server scripts through mCreateDatabaseFromScript and checks whether a database exists.
''' For a newly named database, it can first copy a script with the database name changed.
''' </summary>
Public Class SqlServerHelpers
    Public Sub RunSqlServerScript(ByVal ScriptPath As String, Optional database As String = "master")
        Try
            ' Any failure is passed on, so callers learn that the script did not run.
            mCreateDatabaseFromScript.SqlServerScriptExecute(ScriptPath, database)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Sub RunSqlServerScriptNewDb(ByVal scriptPath As String, ByVal newDbName As String, ByVal isCallCenter As Boolean, Optional database As String = "master")
        Try
            ' An existing database is left alone, and its script is not run.
            If mCreateDatabaseFromScript.CheckDatabaseExists(newDbName) Then
                Exit Sub
            End If
            Dim searchValue As String

            If isCallCenter = False Then
                searchValue = "[WelsanexPos]"
            Else
                searchValue = "[CallCenter]"
            End If
            ' For newDbName Store2, the bracketed default name becomes [Store2] in the script. The
            ' rewritten file's path then replaces scriptPath, so that copy is what runs.
            Dim replaceValue As String = "[" & newDbName & "]"
            scriptPath = mCreateDatabaseFromScript.ReplaceInFileAndSaveNewFile(scriptPath, searchValue, replaceValue)
            mCreateDatabaseFromScript.SqlServerScriptExecute(scriptPath, database)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Function SqlDatabaseExists(ByVal DBName As String) As Boolean
        Try
            Return mCreateDatabaseFromScript.CheckDatabaseExists(DBName)
        Catch ex As Exception
            ' Any error during the check reads as the database not existing.
            Return False
        End Try
    End Function
End Class
