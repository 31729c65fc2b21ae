' Schema upgrade steps for inventory shrinkage, plus removal of old tables and one stored email
' row, run as part of DatabaseVersionCheck. Each method wraps its work in Try/Catch and only
' writes exceptions to the error log, so a failed step never stops the caller. All steps except
' the permission column return early when StartupParameters reports a call center. Where a column
' is added, the same method then fills it for existing rows, so the add must succeed before the
' update has anything to set.
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Private Async Function AddInventoryUsageTimeStampField() As Task

            Try

                If StartupParameters.IsCallCenter() = True Then Exit Function

                Await AddDateField("InventoryUsage", "TimeStamp")
                ' Stamps every existing row with the server's current time, so older usage rows
                ' are not left without a timestamp.
                Await mAdo.SqlExecuteAsync("Update InventoryUsage Set TimeStamp = GetDate()")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        Private Async Function AddInventoryShrinkagePermission() As Task

            Try

                Await AddBooleanField("Permissions", "AllowInventoryShrinkage")
                ' Each user's new shrinkage permission starts equal to their inventory count
                ' permission; for example, a user with AllowInventoryCount true also gets
                ' AllowInventoryShrinkage true.
                Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowInventoryShrinkage] = [AllowInventoryCount]")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        Private Async Function AddInventoryAdjustLogTable() As Task

            Try

                If StartupParameters.IsCallCenter() = True Then Exit Function

                ' Drops the InventoryAdjust table before creating InventoryAdjustLog; if
                ' InventoryAdjustLog already exists, the Create fails and the exception is only
                ' logged.
                Await DropTable("InventoryAdjust")

                Await mAdo.SqlExecuteAsync("Create Table InventoryAdjustLog (Id Int Identity Primary Key, InventoryItemId Int, " _
                    & "Quantity Float, Cost Float, InventoryAdjustReasonId Int, UserId Int, TimeStamp DateTime2," _
                    & "StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        Private Async Function InsertInventoryShrinkageEndOfDayReport() As Task

            Try

                If StartupParameters.IsCallCenter() = True Then Exit Function

                ' Report 25 is added disabled (Disable = 1), with a newly generated RowGuid and an
                ' empty StoreId.
                Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, AutoPrintEndOfDay, Disable, RowGuid, IsSynced, StoreId) " _
                    & "Values (25, N'INVENTORY SHRINKAGE', 25, 25, 0, 1, '" & Guid.NewGuid.ToString & "', 0, N'')")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        Private Async Function ClearFirstDemoEmail() As Task

            Try

                If StartupParameters.IsCallCenter() = True Then Exit Function

                ' Removes only the row whose RowGuid matches this fixed value; if no such row
                ' exists, nothing is deleted.
                Await mAdo.SqlExecuteAsync("Delete From EmailMessages Where RowGuid = 'e70ef8f3-f5fe-4306-8e8f-5e28a5ef58e6'")

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        Private Async Function DropLegacyTables() As Task

            Try

                If StartupParameters.IsCallCenter() = True Then Exit Function

                Dim tables() As String = {"CompTypes", "UserSettings", "QuickServeCustomers", "TicketAlerts", "RetailCategories", "RetailShortcuts",
                    "RetailItemCategories", "RemovedItems", "RemoteMessages", "Notes", "ImageCategories", "ErrorsLog", "DrawerCountTypes",
                    "BankCheckLog", "UpdateStatus", "ConnectedTerminals", "Terminals", "Temperatures", "Layouts", "ItemsOutOf", "ScheduleShifts",
                    "ItemOptionals", "ItemsRunningLow", "ItemStatus", "InventoryTypes", "OrderOptionals", "TipOfTheDay", "PizzaIngredients",
                    "PizzaIngredientSalesReport", "PizzaMenuShortcuts", "PizzaMenuSpecials", "PizzaPrep", "PizzaSalesReport", "PizzaSizes",
                    "PizzaStyles", "PrepTicketLog", "UserActionsLog", "UserAction", "UserActions", "PizzaIngredientsPricing", "PizzaStylesPricing"}

                For Each item In tables

                    ' Tables that are already gone are skipped; an exception on any drop ends the
                    ' loop and leaves the later tables in place.
                    If Await TableExists(item) = True Then Await DropTable(item)

                Next

            Catch ex As Exception

                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

    End Class

End Namespace
