Imports PosExtensions.Database.Concurrency
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Changes only the length of the column and keeps NOT NULL; errors are logged and not
    ''' rethrown, so callers continue.
    ''' </summary>
    Private Async Function IncreaseSizeOfPermissionNameColumn() As Task
        Try
            Await mAdo.SqlExecuteAsync("ALTER TABLE Permissions ALTER COLUMN Permission nvarchar(255) NOT NULL;")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddMissingRowGuidFields() As Task
        Try
            Dim tables = New String() {"CloudbedsTransactions",
                                       "DCDirectDevices",
                                       "DebugLog",
                                       "DeliveryAppRegistrations",
                                       "DeliveryAppTransfers",
                                       "MenuItemCounters",
                                       "SevenShiftsLog",
                                       "SmsLog",
                                       "TabletServerPrintJobs"}

            For Each table In tables
                ' The existence check lets this run repeatedly, since tables that already have
                ' RowGuid are skipped.
                If Await DatabaseHelpers.ColumnExists(table, "RowGuid") = False Then
                    Await DatabaseHelpers.AddUniqueIdentifierColumn(table, "RowGuid")

                    ' Gives each existing row a fresh GUID right after the column is added.
                    Await mAdo.SqlExecuteAsync($"Update {table} Set RowGuid = NewId()")
                End If
            Next
        Catch ex As Exception
            ' The Try wraps the whole loop, so one failing table skips the remaining tables.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
