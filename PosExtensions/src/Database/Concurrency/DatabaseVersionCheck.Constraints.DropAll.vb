' Drops every constraint except the primary key from one named table, logging any error rather
' than raising it.
Imports SettingsHelpers
Namespace Database.Concurrency

Partial Public Class DatabaseVersionCheck
    Public Shared Async Function DropConstraintsOnTable(tableName As String) As Task
        Try
            ' Builds one batch of ALTER TABLE ... DROP CONSTRAINT statements from the sys.objects
            ' rows for that table name, then runs it with EXECUTE; single quotes are doubled so a
            ' name like O'Brien stays inside the literal.
            Await mAdo.SqlExecuteAsync("" _
                                       & "Declare @Sql NVARCHAR(MAX) = N'';" _
                                       & "Select @Sql += N'" _
                                       & "ALTER TABLE ' + OBJECT_NAME(PARENT_OBJECT_ID) + ' DROP CONSTRAINT ' + OBJECT_NAME(OBJECT_ID) + ';'" _
                                       & "FROM SYS.OBJECTS " _
                                       & "WHERE TYPE_DESC Like '%CONSTRAINT' AND [type] != 'PK' AND OBJECT_NAME(PARENT_OBJECT_ID) = '" & Replace(tableName, "'", "''") & "';" _
                                       & "EXECUTE(@Sql)")
        Catch ex As Exception
            ' The exception is not rethrown, so awaiting callers continue as if the drop
            ' succeeded.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
