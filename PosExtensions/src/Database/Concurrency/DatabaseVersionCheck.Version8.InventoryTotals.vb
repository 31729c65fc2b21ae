' Schema-upgrade steps for inventory and discount tables, each catching and logging its own
' exceptions so a failing step does not stop the caller. The inventory steps return at once on
' call-center installs and run without existence checks. The discount steps add a column only if
' it is missing and then seed every existing row with a default.
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddInventoryUnitAliasFields() As Task
        Try
            If StartupParameters.IsCallCenter Then Exit Function
            Await DatabaseHelpers.AddVarCharColumn("InventoryUnits", "PackDescription", 20)
            Await DatabaseHelpers.AddVarCharColumn("InventoryUnits", "CaseDescription", 20)
            ' There is no WHERE clause and no existence guard, so every row's descriptions are
            ' reset to PACKS and CASES whenever this step runs.
            Await mAdo.SqlExecuteAsync("Update InventoryUnits Set PackDescription = N'PACKS'")
            Await mAdo.SqlExecuteAsync("Update InventoryUnits Set CaseDescription = N'CASES'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddInventoryUnitAliasFields")
        End Try
    End Function
    Private Async Function AddInventoryCountTimeColumn() As Task
        Try
            If StartupParameters.IsCallCenter Then Exit Function
            Await AddIntegerField("Inventory", "CountTime")
            Await AddDateField("Inventory", "LastCount")
            ' Back-dates LastCount by 720 days from the server's current date; run on a given day,
            ' every row gets a date 720 days before it.
            Await mAdo.SqlExecuteAsync("Update Inventory Set CountTime = 0, LastCount = dateadd(dd,-720,getdate())")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddInventoryCountTimeColumn")
        End Try
    End Function
    Private Async Function AddInventoryDailyTotalsTable() As Task
        Try
            If StartupParameters.IsCallCenter Then Exit Function
            ' There is no existence check, so on a database that already has the table this
            ' statement fails and the error is only logged. New rows default to IsSynced 0 and get
            ' a fresh RowGuid.
            Await mAdo.SqlExecuteAsync("Create Table InventoryDailyTotals (Id Int Identity Primary Key, InventoryItemId Int, Total Float, EndOfDayId Int, TimeDateStamp DateTime2(7), " &
                                       "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), RowGuid UniqueIdentifier Default NewId())")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddInventoryDailyTotalsTable")
        End Try
    End Function
    Private Async Function AddDiscountAssignmentsAmountColumn() As Task
        Try
            ' The seeding update sits inside this guard, so values set later are never
            ' overwritten.
            If Not Await DatabaseHelpers.ColumnExists("DiscountAssignments", "FixedAmount") Then
                Await AddDoubleColumn("DiscountAssignments", "FixedAmount")
                Await mAdo.SqlExecuteAsync("Update DiscountAssignments Set FixedAmount = 0")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddDiscountAssignmentsAmountColumn")
        End Try
    End Function
    Private Async Function AddDiscountPreTaxColumn() As Task
        Try
            If Not Await DatabaseHelpers.ColumnExists("Discounts", "PreTax") Then
                Await AddBooleanField("Discounts", "PreTax")
                ' Existing discounts are all marked PreTax = 1.
                Await mAdo.SqlExecuteAsync("Update Discounts Set PreTax = 1")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddDiscountPreTaxColumn")
        End Try
    End Function
End Class
End Namespace
