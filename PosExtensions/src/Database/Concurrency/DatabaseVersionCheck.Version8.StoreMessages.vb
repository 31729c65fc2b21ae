' Schema and data upgrade steps for one database version: new permission columns, a StoreMessages
' table and its column rework, a settings type row, a stored password value and seed refund
' reasons. Each step is an async Task that catches any exception, writes it to the error log and
' returns normally, so a failure is never raised to whoever awaits it. The SQL steps share the
' mAdo helper, while the refund seeding opens its own AppDBContext.
Imports LormeTia
Imports PosExtensions.ModelExtensions
Imports SettingsHelpers
Imports PosExtensions.Extensions
Imports PosExtensions.Database.Models
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddBackOfficeEmployeeAndPermissionEditorPermissions() As Task
        Try

            Await AddBooleanField("Permissions", "AllowBackOfficeEmployeeEditor")
            ' Grants the new editor permission to every existing Permissions row.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBackOfficeEmployeeEditor = 1")

            Await AddBooleanField("Permissions", "AllowBackOfficePermissionEditor")
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBackOfficePermissionEditor = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddStoreMessagesTable() As Task
        Try
            ' Creation is skipped when the table already exists, so a repeated run does not fail
            ' on the Create.
            If Not Await TableExists("StoreMessages") Then
                ' RowGuid defaults to NewId(), so inserts need not supply it.
                Await mAdo.SqlExecuteAsync("Create Table StoreMessages(Id Int Identity Primary Key, UserName NVarChar(50), StoreId NVarChar(36), Message NVarChar(Max), " &
                                            "ToStore Bit, IsRead Bit, PosReceived Bit, TimeDateStamp DateTime2(7), RowGuid UniqueIdentifier Not Null Default NewId(), IsSynced Bit, MerchantId NVarChar(36))")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTransactorLocationSettingsType() As Task
        Try
            ' Inserts settings type 55 under parent category 44 with IsSynced 0; any insert error
            ' is only logged.
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsTypes(LocationSettingsTypeId, SettingTypeDesc, ParentCategoryId, IsSynced) " &
                                         "Values(55, 'Serfinsa Transactor (Call Center)', 44, 0)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function FixStoreMessagesReceivedField() As Task
        Try
            ' Replaces the PosReceived column created with the table by a Received column.
            If Await ColumnExists("StoreMessages", "PosReceived") Then

                Await DropField("StoreMessages", "PosReceived")
            End If

            If Await ColumnExists("StoreMessages", "Received") = False Then
                Await AddBitColumn("StoreMessages", "Received", False)
                ' Marks rows already in the table as received; this runs only in the run that adds
                ' the column, so later runs leave the flags alone.
                Await mAdo.SqlExecuteAsync("Update StoreMessages Set Received = 1")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function FixCallCenterPassword() As Task
        Try
            ' Matching both the key and the old value means a password that was already changed is
            ' left untouched.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set Settingvalue = '<CLOUD_SERVICE_PASSWORD>' Where SettingKey = 'CloudServicePassword' And SettingValue = 'xxxxxxxxxxxxxxx'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddRefundReasons() As Task
        Try
            ' Call center setups get no refund reasons.
            If StartupParameters.IsCallCenter() Then Exit Function

            Using _context As New AppDBContext
                _context.RefundReasons.Add(New RefundReason With {.RefundReason1 = "Customer Request", .Disabled = False, .IsSynced = False})
                _context.RefundReasons.Add(New RefundReason With {.RefundReason1 = "Wrong Items Ordered", .Disabled = False, .IsSynced = False})
                _context.RefundReasons.Add(New RefundReason With {.RefundReason1 = "Store Comp", .Disabled = False, .IsSynced = False})
                _context.RefundReasons.Add(New RefundReason With {.RefundReason1 = "Manager Refund", .Disabled = False, .IsSynced = False})
                _context.RefundReasons.Add(New RefundReason With {.RefundReason1 = "Unspecified Reason", .Disabled = False, .IsSynced = False})
                ' All five reasons are written by this single save.
                Await _context.SaveChangesAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
