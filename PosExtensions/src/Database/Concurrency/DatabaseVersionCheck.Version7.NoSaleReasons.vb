' Schema-upgrade steps for the database version check. They add two numeric columns to the
' modifier group and level tables, replace the no-sale reason list with a fixed set, and create a
' no-sale log table. Each step catches any exception and passes it to WriteErrorLog, so the caller
' is never stopped by a failing step.
Imports SettingsHelpers
Imports PosExtensions.Database

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddModifierGroupMaximumAllowedField() As Task
        Try

            ' The column is added only when ColumnExists reports it missing, so running this again
            ' changes nothing.
            If Not Await ColumnExists("OptionalGroups", "MaximumAllowed") Then
                Await AddDoubleColumn("OptionalGroups", "MaximumAllowed")
                Await AddIntegerFieldDefaultValue("OptionalGroups", "MaximumAllowed", 0)
                ' Fills rows that existed before the default was set, so every group starts at 0.
                Await mAdo.SqlExecuteAsync("Update OptionalGroups Set MaximumAllowed = 0")
            End If


        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddModifierLevelQuantityMultiplierField() As Task
        Try

            ' Same guarded pattern as the MaximumAllowed step, with 1 as the default and
            ' backfilled value.
            If Not Await ColumnExists("OptionalLevels", "QuantityMultiplier") Then
                Await AddDoubleColumn("OptionalLevels", "QuantityMultiplier")
                Await AddIntegerFieldDefaultValue("OptionalLevels", "QuantityMultiplier", 1)
                Await mAdo.SqlExecuteAsync("Update OptionalLevels Set QuantityMultiplier = 1")
            End If


        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddNewNoSaleReasons() As Task
        Try

            ' Clearing the table first means a rerun ends with exactly these ten reasons instead
            ' of duplicates; if an insert throws, the later inserts are skipped and only the rows
            ' inserted so far remain.
            Await mAdo.SqlExecuteAsync("Delete From NoSaleReasons")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Insert Slip')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Change Drawer')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Customer Change')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Server Change')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Add Funds')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Drawer Error')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Unlisted Reason')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Remove Large Bills')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Count Drawer')")
            Await mAdo.SqlExecuteAsync("Insert Into NoSaleReasons (NoSaleReason) Values('Remove Drawer')")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddNoSaleLog() As Task
        Try
            ' There is no existence check, so when the table already exists the CREATE throws and
            ' the error is only logged.
            Await mAdo.SqlExecuteAsync("CREATE TABLE NoSaleLog(NoSaleLogId INT IDENTITY PRIMARY KEY,UserId Int,NoSaleReasonId Int,PosStationId Int,CashDrawerId Int,TimeDateStamp SmallDateTime)")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
