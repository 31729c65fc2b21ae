' Schema-upgrade steps for the DatabaseVersionCheck class that add integration and logging tables,
' plus a notes column and an SMS permission column. Each step issues its SQL through
' mAdo.SqlExecuteAsync or the shared field helpers. All steps except the SMS permission step
' return early on call-center installs. Exceptions go to ErrorLog and are not rethrown.
Imports PosExtensions.Database.HistoricData
Imports PosExtensions.Database.Concurrency
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' The result is True only when AddNVarCharField reports success. On call-center installs it
    ''' returns False, and after a logged exception control reaches End Function, so VB returns the
    ''' default False.
    ''' </summary>
    Private Async Function AddInventoryReceivedNotesField() As Task(Of Boolean)
        Try
            If StartupParameters.IsCallCenter Then Return False
            Return Await AddNVarCharField("InventoryReceived", "Notes", 100)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the create statement finishes. A failed create, for example when the table
    ''' already exists, is logged and yields the default False.
    ''' </summary>
    Private Async Function AddCloudbedsTransactionsTable() As Task(Of Boolean)
        Try
            If StartupParameters.IsCallCenter Then Return False
            Await mAdo.SqlExecuteAsync("Create Table CloudbedsTransactions (Id Int Identity Primary Key, TransactionType NVarChar(50), Request NVarChar(Max), Response NVarChar(Max), StatusCode NVarChar(50), RecordId NVarChar(50), TimeStamp DateTime2)")
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Task-returning steps give callers no success signal, so a logged exception still completes
    ''' the task normally.
    ''' </summary>
    Private Async Function AddDeliveryAppRegistrationsTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Return
            Await mAdo.SqlExecuteAsync("Create Table DeliveryAppRegistrations (Id Int Identity Primary Key, DriverId Int, Code Int, TimeStamp DateTime2)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddDeliveryAppTransfersTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Return
            Await mAdo.SqlExecuteAsync("Create Table DeliveryAppTransfers (Id Int Identity Primary Key, Json NvarChar(Max), StatusCode Int, Code Int, Driverid Int, TimeStamp DateTime2)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddSmsPermission() As Task
        Try
            ' Unlike the other steps, this one also runs on call-center installs.
            Await AddBooleanField("Permissions", "AllowSms")
            ' The column must be added before this update runs. The update then sets the new flag
            ' on every existing Permissions row.
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowSms] = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddSmsLogTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Return
            Await mAdo.SqlExecuteAsync("Create Table SmsLog (Id Int Identity Primary Key, Phone NVarChar(50), Message NvarChar(320), UserId Int, Sid NVarChar(50), TimeStamp DateTime2)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function CreateDebugLogTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Return
            Await mAdo.SqlExecuteAsync("Create Table DebugLog (Id Int Identity Primary Key, StationId Int, Message NVarChar(255), TimeStamp DateTime2)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function CreateSevenShiftsLogTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Return
            Await mAdo.SqlExecuteAsync("Create Table SevenShiftsLog (Id Int Identity Primary Key, TransactionType NVarChar(50), Request NVarChar(Max), Response NVarChar(Max), Status NVarChar(10), TimeStamp DateTime2)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
