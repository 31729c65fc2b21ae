' Schema upgrade steps for DatabaseVersionCheck: two add a boolean column to Permissions and
' switch it on for every existing row, and the third widens QBUpdateLog.StatusDescription. Each
' step catches and logs its own exceptions instead of rethrowing; only the last reports a Boolean
' result.
Imports SharedModels
Imports System.Data.SqlClient
Imports PosExtensions.Database.QuickBooksConnector
Imports PosExtensions.Database.WooCommerceConnector
Imports SettingsHelpers
Imports SharedClassesConstants
Imports PosExtensions.Database.CrimsonConnector
Imports ValtenixSharedExtensions

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddMobileDeviceSettingsPermission() As Task
        Try

            Await AddBooleanField("Permissions", "AllowMobileDeviceSettings")
            ' Grants the new right to every existing row; if AddBooleanField throws, this update
            ' is skipped.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowMobileDeviceSettings = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddManualWeightEntryPermission() As Task
        Try

            Await AddBooleanField("Permissions", "AllowManualWeightEntry")
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowManualWeightEntry = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function IncreaseQuickBooksUpdateLogColumnSize() As Task(Of Boolean)
        Dim success As Boolean
        Try

            'this may not exist if this is a call center
            If StartupParameters.IsCallCenter Then Exit Try
            Await DropConstraintByName("QBUpdateLog", "SSMA_CC$QBUpdateLog$StatusDescription$disallow_zero_length")
            Await mAdo.SqlExecuteAsync("Alter Table QBUpdateLog Alter Column StatusDescription nvarchar(max)")
            success = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' False when skipped for a call center or when any statement failed; True only after the
        ' alter completes.
        Return success
    End Function

End Class
End Namespace
