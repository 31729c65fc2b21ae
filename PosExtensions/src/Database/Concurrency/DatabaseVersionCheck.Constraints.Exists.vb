' Reports whether a named constraint exists on a named table. It runs a parameterized query
' against sys.objects and treats any returned row as proof that the constraint exists. Errors are
' logged and reported as false.
Imports System.Data.SqlClient
Imports PosExtensions.Database.DatabaseHelpers
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Check if  a Constraint exists.  Returns false if Constraint doesn't exist or else true.
    ''' </summary>
    ''' <param name="tableName">Name of the table</param>
    ''' <param name="constraintName">Name of the Constraint</param>
    ''' <returns>True or false value</returns>
    Public Async Function ConstraintExists(tableName As String, constraintName As String) As Task(Of Boolean)
        Dim result As Boolean
        Try
            Dim sql = "SELECT OBJECT_NAME(OBJECT_ID) AS NameofConstraint " &
                      ",SCHEMA_NAME(schema_id) AS SchemaName " &
                      ",OBJECT_NAME(parent_object_id) AS TableName" &
                      ",type_desc AS ConstraintType "
            ' The LIKE '%CONSTRAINT' filter matches type_desc values ending in CONSTRAINT, such as
            ' PRIMARY_KEY_CONSTRAINT or FOREIGN_KEY_CONSTRAINT. Both names are compared as bare
            ' object names, so the schema plays no part in the match.
            sql += "FROM sys.objects WHERE type_desc LIKE '%CONSTRAINT' AND OBJECT_NAME(OBJECT_ID)=@constraintName And OBJECT_NAME(parent_object_id)=@tableName"
            Using conn = New SqlConnection(ConnString)
                conn.Open()
                Using cmd = New SqlCommand(sql, conn)
                    ' A Nothing argument is sent as an empty string, so the parameter always
                    ' carries a value.
                    cmd.Parameters.AddWithValue("@constraintName", If(constraintName, ""))
                    cmd.Parameters.AddWithValue("@tableName", If(tableName, ""))
                    Using rd = Await cmd.ExecuteReaderAsync
                        ' Only the presence of a row matters; the selected columns are never read.
                        result = rd.HasRows
                        cmd.Dispose()
                        rd.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any exception, including a connection failure, yields False, so a caller cannot tell
            ' an absent constraint from a failed check.
            result = False
        End Try
        Return result
    End Function
End Class
End Namespace
