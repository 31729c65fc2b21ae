Imports LormeTia
Imports Welsanex.DataTypeValue
Imports Welsanex.GetDefaultValues
Imports PosExtensions.MasterDataManager
Imports PosExtensions.SharedServices
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Adds DrawerResetId to seven tables where it is missing, then sets it to 0 where null. Any
    ''' error is logged and not rethrown, so the caller carries on, and the tables handled before
    ''' the failing step keep their changes.
    ''' </summary>
    Private Async Function AddDrawerResetIdFields() As Task
        Try

            ' The existence check lets this step run again on an upgraded database without adding
            ' the column twice.
            If Not (Await DatabaseHelpers.ColumnExists("Tickets", "DrawerResetId")) Then
                Await AddIntegerField("Tickets", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("Tickets", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("CashDrops", "DrawerResetId")) Then
                Await AddIntegerField("CashDrops", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("CashDrops", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("DriverDeposits", "DrawerResetId")) Then
                Await AddIntegerField("DriverDeposits", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("DriverDeposits", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("ServerDeposits", "DrawerResetId")) Then
                Await AddIntegerField("ServerDeposits", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("ServerDeposits", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("PaidOutTransactions", "DrawerResetId")) Then
                Await AddIntegerField("PaidOutTransactions", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("PaidOutTransactions", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("Refunds", "DrawerResetId")) Then
                Await AddIntegerField("Refunds", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("Refunds", "DrawerResetId", 0)
            End If

            If Not (Await DatabaseHelpers.ColumnExists("Transactions", "DrawerResetId")) Then
                Await AddIntegerField("Transactions", "DrawerResetId")
                Await AddIntegerFieldDefaultValue("Transactions", "DrawerResetId", 0)
            End If

            ' These updates run on every call, not just when a column was added. Each call sets
            ' DrawerResetId to 0 only in rows where it is still null.
            Await mAdo.SqlExecuteAsync("Update Tickets Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update CashDrops Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update DriverDeposits Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update ServerDeposits Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update PaidOutTransactions Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update Refunds Set DrawerResetId = 0 Where DrawerResetId Is Null")
            Await mAdo.SqlExecuteAsync("Update Transactions Set DrawerResetId = 0 Where DrawerResetId Is Null")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
