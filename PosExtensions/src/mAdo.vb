' Runs SQL statements that return no rows through three connection sources: the call-center
' connection string, a connection from ConnectionString.ConnString, and the application's database
' context. The methods catch their own failures and log them rather than throwing. The
' DatabaseRoutines save functions and UpdateStoreId all go through SqlExecuteAsync, which rewrites
' Boolean text before it runs the statement.
Imports PosExtensions.DatabaseRoutines
Imports SettingsHelpers

Public Class mAdo

    Public Shared Function DoSqlCallCenter(ByVal sql As String) As Boolean

        Try

            Dim myConn As New SqlClient.SqlConnection
            Dim myCmd As New SqlClient.SqlCommand

            ' The Using blocks dispose the command and the connection even when Open or
            ' ExecuteNonQuery throws.
            Using myConn
                Using myCmd
                    myConn.ConnectionString = ConnStringCallCenter()
                    myConn.Open()
                    myCmd.CommandText = sql
                    myCmd.Connection = myConn
                    myCmd.ExecuteNonQuery()
                End Using
            End Using

            DoSqlCallCenter = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failures are logged twice, once generally and once with the statement text.
            ErrorLog.WriteErrorLogSql(ex, sql)
            DoSqlCallCenter = False
        End Try

    End Function

    Public Shared Function DoSqlForeignLanguages(ByVal sql As String) As Boolean

        Try

            Dim myConn As SqlClient.SqlConnection
            Dim myCmd As SqlClient.SqlCommand

            myConn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            Using myConn
                myConn.Open()
                myCmd = New SqlClient.SqlCommand(sql, myConn)
                myCmd.ExecuteNonQuery()
                myCmd.Dispose()
                myConn.Close()
                myConn.Dispose()
            End Using

            DoSqlForeignLanguages = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ErrorLog.WriteErrorLogSql(ex, sql)
            DoSqlForeignLanguages = False
        End Try

    End Function

    Public Shared Async Function SqlExecuteAsync(sql As String) As Task(Of Integer)

        Dim values As Integer

        Try

            ' Doubles the quote in the sequence \'a so that it does not end a literal early.
            sql = sql.Replace("\'a", "\''a")

            'convert true/false input to numeric 1/0
            sql = sql.Replace(", False", ", 0")
            ' VB concatenation turns Booleans into "True" or "False", so a statement such as
            ' "Values (5, True)" becomes "Values (5, 1)".
            sql = sql.Replace(", True", ", 1")
            sql = sql.Replace("= True", "= 1")
            sql = sql.Replace("= False", "= 0")

            Using Context As New LormeTia.AppDBContext
                ' A CommandTimeout of 0 lets long statements run with no time limit.
                Context.Database.CommandTimeout = 0
                values = Await Context.Database.ExecuteSQLCommandAsync(sql)
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLogSql(ex, sql)
            ' -1 signals failure to callers. Otherwise the result is the value returned by
            ' ExecuteSQLCommandAsync.
            values = -1
        End Try

        Return values

    End Function

    Public Shared Async Function UpdateStoreId(tableName As String, idColumnName As String, idColumnValue As Integer, storeId As String) As Task

        Try

            ' Table and column names are placed in the statement as given, and only storeId is
            ' quoted. For example, ("Orders", "OrderId", 7, "A'1") gives "Update Orders Set
            ' StoreId = 'A''1' Where OrderId = 7".
            Await mAdo.SqlExecuteAsync("Update " & tableName & " Set StoreId = '" & SqlLiteral(storeId) & "' Where " & idColumnName & " = " & idColumnValue)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function
    

End Class
