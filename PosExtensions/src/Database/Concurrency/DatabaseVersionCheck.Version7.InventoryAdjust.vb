' Version 7 schema upgrade steps, each run through the shared mAdo connection: creating and
' seeding a lookup of inventory adjustment reasons, creating the adjustment table with zero
' defaults, backfilling the customer start date and giving it a default, and adding an invoice
' number to received inventory. Every step catches and logs its own exception, so a failure never
' reaches the caller and the later steps still run.
Imports PosExtensions.Database.Library
Imports PosExtensions.Database.POS
Imports SettingsHelpers

Namespace Database.Concurrency


    Partial Public Class DatabaseVersionCheck

        Private Async Function AddInventoryAdjustReasonsTable() As Task
            Try
                ' With the default IDENTITY seed, a fresh table gives Spillage id 1 through Other
                ' id 6 in insert order; an exception at any statement skips the remaining inserts
                ' and leaves a partial list.
                Await mAdo.SqlExecuteAsync("CREATE TABLE InventoryAdjustReasons(InventoryAdjustReasonId INT IDENTITY PRIMARY KEY, InventoryAdjustReason NVarChar(20))")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Spillage')")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Breakage')")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Overpour')")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Charity')")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Internal Use')")
                Await mAdo.SqlExecuteAsync("Insert Into InventoryAdjustReasons (InventoryAdjustReason) Values ('Other')")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddInventoryAdjustTable() As Task
            Try
                Await mAdo.SqlExecuteAsync("CREATE TABLE InventoryAdjust(InventoryAdjustId INT IDENTITY PRIMARY KEY, InventoryItemId Int, QtyAdjust float, CostAdjust float, InventoryAdjustReasonId Int, TimeDateStamp SmallDateTime)")
                Await AddIntegerFieldDefaultValue("InventoryAdjust", "InventoryItemId", 0)
                Await AddIntegerFieldDefaultValue("InventoryAdjust", "QtyAdjust", 0)
                Await AddIntegerFieldDefaultValue("InventoryAdjust", "InventoryAdjustReasonId", 0)
                Await AddIntegerFieldDefaultValue("InventoryAdjust", "CostAdjust", 0)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddCustomerSinceDefaultValue() As Task
            Try
                ' Existing nulls are filled first, because a column default applies only to rows
                ' inserted later.
                Await mAdo.SqlExecuteAsync("Update Customers Set CustomerSince = GetDate() Where CustomerSince Is Null")
                Await AddDateFieldDefaultValue("Customers", "CustomerSince")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddInventoryReceivedInvoiceField() As Task
            Try
                Await DatabaseHelpers.AddVarCharField("InventoryReceived", "InvoiceNumber", 50)
                ' Runs only if adding the field raised no exception, and sets every existing row
                ' to the placeholder.
                Await mAdo.SqlExecuteAsync("Update InventoryReceived Set InvoiceNumber = 'n/a'")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class

End Namespace
