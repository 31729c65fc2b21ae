' Schema and data upgrade steps for the database version check: dropping an index, testing whether
' a table exists, folding even-split quantities into ticket prices and removing obsolete
' TicketDetails columns. Every method catches its own exceptions and writes them to ErrorLog, so a
' failed step never stops the caller. The instance methods share mAdo for execution, while
' TableExists opens its own connection from ConnString.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Concurrency.DatabaseUpdateMethods
Imports SettingsHelpers.ConnectionString

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck
        Public Async Function DropIndex(tableName As String, indexName As String) As Task
            Try
                ' Index and table names are joined straight into the statement text, so both must
                ' be valid T-SQL identifiers.
                Await mAdo.SqlExecuteAsync("Drop Index " & indexName & " On " & tableName)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Being Shared, this can be called without an instance because it never touches mAdo.
        ''' </summary>
        Public Shared Async Function TableExists(tableName As String) As Task(Of Boolean)
            Try
                Dim tableFound As Boolean = False
                Dim sql As String = "Select * From Information_Schema.Tables Where table_name = @TableName"
                Using cn As New SqlConnection(ConnString())
                    cn.Open()
                    Using cmd As New SqlCommand(sql, cn)
                        ' A Nothing name is sent as an empty string.
                        cmd.Parameters.AddWithValue("@TableName", If(tableName, String.Empty))
                        Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                            ' Any row sets the flag; table_name alone is matched, so a table of
                            ' that name in any schema counts.
                            Do While Await dr.ReadAsync
                                tableFound = True
                            Loop
                            cmd.Dispose()
                            dr.Close()
                            cn.Close()
                            cn.Dispose()
                        End Using
                    End Using
                End Using

                Return tableFound
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' A query failure reads the same as a missing table.
                Return False
            End Try
        End Function

        Private Async Function UpdateTicketTextSplitSetting() As Task
            Try
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey ='TicketTextSplit'")
                ' Price 5.00 with SplitEvenQty 3 becomes 15.00; quantities of 0 or 1 leave prices
                ' unchanged. This reads SplitEvenQty, so it must run before DropSplitEvenQtyField.
                Await mAdo.SqlExecuteAsync("Update TicketDetails Set Price = CONVERT(DECIMAL(10,2),Price*SplitEvenQty) Where SplitEvenQty > 1")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function DropActualQuantityField() As Task
            Try
                ' The existence check lets this step rerun without error once the column is gone.
                If Await DatabaseHelpers.ColumnExists("TicketDetails", "ActualQuantity") Then
                    Await mAdo.SqlExecuteAsync("Alter Table TicketDetails Drop Column ActualQuantity")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function DropSplitEvenQtyField() As Task
            Try
                If Await DatabaseHelpers.ColumnExists("TicketDetails", "SplitEvenQty") Then
                    Await DropColumn("TicketDetails", "SplitEvenQty")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
