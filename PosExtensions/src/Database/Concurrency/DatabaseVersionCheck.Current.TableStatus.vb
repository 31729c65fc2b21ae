' Creates the table-status definition and event tables, then seeds one definition row per
' TableStatus value, logging any failure instead of propagating it.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region "Database Version Checks"
  Private Async Function AddTableStatusDefinitions() As Task
    Try
      Dim sQuery As String = "Create Table TableStatusDefinitions(Id Int Identity Primary Key, TableStatusId Int, Position Int, Description NVarChar(50), Disable Bit, Color NVarChar(50), "
      sQuery &= "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), RowGuid UniqueIdentifier Default NewId())"
      ' If either Create Table call throws, control jumps straight to the catch, so the remaining
      ' statements, including all seed inserts, are skipped.
      Await mAdo.SqlExecuteAsync(sQuery)
      sQuery = "Create Table TableStatusEvents(Id Int Identity Primary Key, SeatingChartId Int, TicketId Int, TableStatusId Int, TimeDateStamp DateTime2, UserId Int, Archived Bit, "
      sQuery &= "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), RowGuid UniqueIdentifier Default NewId())"
      Await mAdo.SqlExecuteAsync(sQuery)
      ' Position follows the enum's GetValues order starting at 1, so the third value gets
      ' Position 3.
      Dim iPosition As Integer = 1
      For Each enumTable As TableStatus In [Enum].GetValues(GetType(TableStatus))
        Dim sTableColor As String = SeatingChartHelpers.ColorFromTableStatus(enumTable, True)
        sQuery = "Insert Into TableStatusDefinitions (TableStatusId, Position, Description, Disable, Color, IsSynced, RowGuid) Values ("
        ' Seed rows leave StoreId and MerchantId null, and the description is the enum name passed
        ' through SplitString.
        sQuery &= enumTable & ", " & iPosition & ", '" & mSplitString.SplitString(enumTable.ToString) & "', 0, '" & sTableColor & "', 0, NewId())"
        Await mAdo.SqlExecuteAsync(sQuery)
        iPosition += 1
      Next
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

#End Region
End Class
End Namespace
