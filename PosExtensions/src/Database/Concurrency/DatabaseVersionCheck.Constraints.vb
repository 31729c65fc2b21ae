' Drops the foreign key on one table column, if one exists. A parameterised INFORMATION_SCHEMA
' query on its own short-lived connection finds the constraint name. That connection is closed
' before the ALTER TABLE is sent through mAdo. Any exception is written to ErrorLog and not
' rethrown, so callers cannot tell a failed drop from a column that had no key.
Imports System.Threading.Tasks
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Public Async Function DropForeignKey(tableName As String, columnName As String) As Task
        Try
            Dim sqlString As String
            Dim strQuery As String
            Dim Rdr As SqlClient.SqlDataReader = Nothing
            Dim Cmd As SqlClient.SqlCommand = Nothing
            Dim sqlConnection As SqlClient.SqlConnection
            Dim foreignKeyName As String = String.Empty
            ' The inner join to REFERENTIAL_CONSTRAINTS keeps only foreign keys, because primary
            ' and unique keys also appear in KEY_COLUMN_USAGE but have no referential row.
            sqlString = "SELECT KCU.CONSTRAINT_NAME FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS AS RC "
            sqlString &= "INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE AS KCU ON KCU.CONSTRAINT_CATALOG = RC.CONSTRAINT_CATALOG "
            sqlString &= "And KCU.CONSTRAINT_SCHEMA = RC.CONSTRAINT_SCHEMA And KCU.CONSTRAINT_NAME = RC.CONSTRAINT_NAME "
            sqlString &= "WHERE KCU.TABLE_NAME = @tableName AND KCU.COLUMN_NAME = @columnName"

            sqlConnection = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            Try
                sqlConnection.Open()
                Cmd = New SqlClient.SqlCommand(sqlString, sqlConnection)
                ' A Nothing name is sent as an empty string, which matches no table, so no row is
                ' read and nothing is dropped.
                Cmd.Parameters.AddWithValue("@tableName", If(tableName, String.Empty))
                Cmd.Parameters.AddWithValue("@columnName", If(columnName, String.Empty))
                Rdr = Await Cmd.ExecuteReaderAsync()

                ' If several constraints match, each read overwrites the last, so only the final
                ' row's name is dropped.
                While Await Rdr.ReadAsync()
                    foreignKeyName = Rdr(0).ToString
                End While
            Finally
                If Cmd IsNot Nothing Then Cmd.Dispose()
                If Rdr IsNot Nothing Then Rdr.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

            ' An empty name here means the lookup found no foreign key for this table and column.
            If Len(foreignKeyName) > 0 Then
                'If the foreignKey Does exist, drop it
                strQuery = "Alter Table " & tableName & " Drop Constraint " & foreignKeyName
                Await mAdo.SqlExecuteAsync(strQuery)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
