' Schema-upgrade steps that add the EndShiftLog table and new columns, then backfill existing rows
' with plain SQL through mAdo. Each step runs its statements in order inside one Try, so any
' failure is written to ErrorLog and skips that step's remaining statements without reaching the
' caller. Columns must be added before the UPDATE statements that fill them.
Imports System.Data.SqlClient
Imports PosExtensions.Database
Imports SystemInterfaces
Imports PosExtensions.Interfaces
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddEndShiftDepositsOffsetField() As Task
        Try

            Await AddDoubleColumn("EndShiftLog", "DepositsOffset")
            Await AddIntegerFieldDefaultValue("EndShiftLog", "DepositsOffset", 0)
            Await AddBooleanField("EndShiftLog", "DrawerReset")
            Await AddIntegerFieldDefaultValue("EndShiftLog", "DrawerReset", 0)
            Await AddIntegerField("EndShiftLog", "DrawerResetId")
            Await AddIntegerFieldDefaultValue("EndShiftLog", "DrawerResetId", 0)
            ' DrawerReset copies Archived: archived rows get 1 and unarchived rows get 0. Rows
            ' whose Archived is NULL match neither statement and are left untouched.
            Await mAdo.SqlExecuteAsync("Update EndShiftLog Set DrawerReset = 0 Where Archived = 0")
            Await mAdo.SqlExecuteAsync("Update EndShiftLog Set DrawerReset = 1 Where Archived = 1")
            ' Every existing row gets DrawerResetId 0, with no filter.
            Await mAdo.SqlExecuteAsync("Update EndShiftLog Set DrawerResetId = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddEndShiftLogTable() As Task
        Try
            ' If EndShiftLog already exists, SQL Server rejects CREATE TABLE. That error is caught
            ' and logged, so running this step again does nothing.
            Await mAdo.SqlExecuteAsync("CREATE TABLE EndShiftLog(EndShiftLogID INT IDENTITY(1,1) NOT NULL, " &
                                       "TimeDateStamp smalldatetime NULL, " &
                                       "ManagerID INT NULL, " &
                                       "UserId INT NULL, " &
                                       "IsDriver BIT NULL, " &
                                       "TextReport nVarchar(Max), " &
                                       "Archived BIT NULL, " &
                                       "TerminalId INT NULL, CashDrawerId INT NULL)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddErpIdFields() As Task
        Try
            ' One Try covers all four tables, so a failure on one table skips the tables after it.
            Await AddVarCharColumn("RegularMenu", "ERPID",32)
            Await AddVarCharColumn("BarMenu", "ERPID", 32)
            Await AddVarCharColumn("Optionals", "ERPID", 32)
            Await AddVarCharColumn("BarOptionals", "ERPID", 32)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddEventPricingDisableAtEndOfDayField() As Task
        Try

            Await AddBooleanField("EventPricing", "DisableAtEndOfDay")
            Await AddIntegerFieldDefaultValue("EventPricing", "DisableAtEndOfDay", 0)
            ' Sets DisableAtEndOfDay to 0 on every existing row, so no row keeps a NULL there.
            Await mAdo.SqlExecuteAsync("Update EventPricing Set DisableAtEndOfDay = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
