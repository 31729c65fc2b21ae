' Schema-upgrade helpers that add or rename columns, add a default constraint and create a table
' by sending SQL text through mAdo.SqlExecuteAsync. Each method catches its own exceptions and
' writes them to ErrorLog, so an awaiting caller never sees a failure. Only AddDateField and
' AddIntegerField check for the column first; the others run unconditionally, so a repeated call
' fails and is only logged.
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


  Public Async Function AddDateField(tableName As String, columnName As String) As Task
    Try
      ' If the column already exists the call does nothing, so it can be repeated across upgrades.
      If Await DatabaseHelpers.ColumnExists(tableName, columnName) = True Then
        Return
      End If
      Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add " & columnName & " DATETIME")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Public Async Function AddDateFieldDefaultValue(tableName As String, columnName As String) As Task
    Try
      ' The constraint is named DF_<table>_<column>; for example, table Orders and column Created
      ' give DF_Orders_Created.
      Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add CONSTRAINT DF_" & tableName & "_" & columnName & " DEFAULT  (getdate()) FOR " & columnName)
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Public Async Function AddDoubleColumn(tableName As String, columnName As String) As Task
    Try
      Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add " & columnName & " FLOAT")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Public Async Function AddEmployeeFingerprintsTable() As Task
    Try
      Await mAdo.SqlExecuteAsync("Create Table EmployeeFingerprints(EmployeeFingerprintId Int Identity Primary Key, UserId Int DEFAULT (0) Null, CreatedByUserId Int DEFAULT (0) Null, TimeDateStamp DateTime2 NULL DEFAULT (getdate()), FingerPosition Int DEFAULT (0) Null, XMLFingerprint nVarchar(Max) Null)")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Public Async Function AddForeignLanguagesScreenKeyField() As Task
    Try
      ' All steps share one Try, so if dropping the index fails, the column, default and backfill
      ' steps are all skipped.
      Await mAdo.SqlExecuteAsync("Drop Index ForeignLanguages$EnglishText On ForeignLanguages")
      Await AddIntegerField("ForeignLanguages", "ScreenID")
      Await AddIntegerFieldDefaultValue("ForeignLanguages", "ScreenID", 0)
      ' A default added to an existing column applies only to later inserts, so rows already
      ' present are set to 0 here.
      Await mAdo.SqlExecuteAsync("Update ForeignLanguages Set ScreenID = 0 Where ScreenID Is Null")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Public Async Function RenameColumn(tableName As String, currentColumnName As String, newColumnName As String) As Task
    Try
      ' For example, ("Items", "Qty", "Quantity") sends sp_rename 'Items.Qty', 'Quantity',
      ' 'COLUMN';.
      Await mAdo.SqlExecuteAsync("sp_rename '" & tableName & "." & currentColumnName & "', '" & newColumnName & "', 'COLUMN';")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function


  Public Async Function AddIntegerField(tableName As String, columnName As String) As Task
    Try
      Dim sql As String = "Alter Table [" & tableName & "] Add " & columnName & " INT"
      If Await DatabaseHelpers.ColumnExists(tableName, columnName) = True Then
        Return
      End If
      Await mAdo.SqlExecuteAsync(sql)
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

End Class
End Namespace
