' Upgrades the database schema by adding manager permission columns to the Permissions table and
' inserting an end-of-day report row. Each column is added as a boolean field and given an integer
' default of 0. An Update then sets every existing row to 1. Each method catches and logs its own
' errors, so callers continue even if a step fails.
Imports WelsanexPOS.NETStandard.Extensions
Imports SettingsHelpers

Namespace Database.Concurrency

Partial Public Class DatabaseVersionCheck

    Private Async Function AddManagerPermissions() As Task

        Try

            ' The default of 0 is set before the Update. So rows already present all end up with
            ' 1, while the column default stays 0.
            Await AddBooleanField("Permissions", "ManagerResetDrawer")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerResetDrawer", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerResetDrawer = 1")

            Await AddBooleanField("Permissions", "ManagerEndOfDay")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerEndOfDay", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerEndOfDay = 1")

            Await AddBooleanField("Permissions", "ManagerReports")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerReports", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerReports = 1")

            Await AddBooleanField("Permissions", "ManagerOrders")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerOrders", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerOrders = 1")

            Await AddBooleanField("Permissions", "ManagerCashDrops")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerCashDrops", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerCashDrops = 1")

            Await AddBooleanField("Permissions", "ManagerBanking")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerBanking", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerBanking = 1")

            Await AddBooleanField("Permissions", "ManagerSystem")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerSystem", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerSystem = 1")


        Catch ex As Exception

            ' The exception is logged and not rethrown, so a failure partway through leaves the
            ' columns added before it in place.
            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddManagerShutdownPermission() As Task

        Try

            ' This uses the same add, default and update sequence as the other manager columns,
            ' with existing rows set to 1.
            Await AddBooleanField("Permissions", "ManagerShutDown")
            Await AddIntegerFieldDefaultValue("Permissions", "ManagerShutDown", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set ManagerShutDown = 1")

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddMandatoryGratuitiesEndOfDayReport() As Task

        Try

            ' The ReportId, ButtonPosition and ButtonImageId values are all hard-coded to 16. If
            ' this insert fails, the error is only logged.
            Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, AutoPrintEndOfDay, Disable) Values(16,'Mandatory Gratuities', 16, 16, 0, 0)")

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

End Class

End Namespace
