' Two schema-upgrade steps: one adds pay columns to the PermissionMapping, TimeSheet and Schedule
' tables and zeroes them, and the other creates a prep-ticket log, adds a prep-reprint permission
' and relabels two ticket buttons. Each step awaits its statements one at a time through the
' class's helpers and mAdo, so any exception ends the rest of that step.
Imports System.Data.SqlClient
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Database.SqlServerAdo

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Each column is added before its default is set, since the default needs the column. The
    ''' double columns also get their 0 default through the integer default helper.
    ''' </summary>
    Private Async Function AddPayrollFields() As Task
        Try
            Await AddIntegerField("PermissionMapping", "PayType")
            Await AddIntegerFieldDefaultValue("PermissionMapping", "PayType", 0)
            Await AddDoubleColumn("PermissionMapping", "Salary")
            Await AddIntegerFieldDefaultValue("PermissionMapping", "Salary", 0)
            Await AddIntegerField("TimeSheet", "PayType")
            Await AddIntegerFieldDefaultValue("TimeSheet", "PayType", 0)
            Await AddDoubleColumn("TimeSheet", "HourlyPay")
            Await AddIntegerFieldDefaultValue("TimeSheet", "HourlyPay", 0)
            Await AddDoubleColumn("TimeSheet", "OTHours1")
            Await AddIntegerFieldDefaultValue("TimeSheet", "OTHours1", 0)
            Await AddDoubleColumn("TimeSheet", "OTHours2")
            Await AddIntegerFieldDefaultValue("TimeSheet", "OTHours2", 0)
            Await AddDoubleColumn("TimeSheet", "LaborCost")
            Await AddIntegerFieldDefaultValue("TimeSheet", "LaborCost", 0)

            Await AddDoubleColumn("Schedule", "HourlyPay")
            Await AddIntegerFieldDefaultValue("Schedule", "HourlyPay", 0)

            ' These updates write zero into rows that already exist. The first also sets BasePay,
            ' which is not added here, so it must already exist or the statement throws.
            Await mAdo.SqlExecuteAsync("Update PermissionMapping Set PayType=0, Salary=0, BasePay=0")
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set PayType=0,HourlyPay=0, OTHours1=0, OTHours2=0, LaborCost=0")
            Await mAdo.SqlExecuteAsync("Update Schedule Set HourlyPay=0")
        Catch ex As Exception
            ' The error is only logged, so callers see a finished task even when the step stopped
            ' part-way.
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddPrepPrintTable() As Task
        Try
            ' Creation is guarded so a rerun does not fail, but the default calls below run every
            ' time.
            If Not Await TableExists("PrepTicketLog") Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE PrepTicketLog(PrepTicketId INT IDENTITY PRIMARY KEY, TicketId Int, PrepText nVarchar(Max), PrepPrinterId Int, ReprintCount Int, TimeDateStamp DateTime)")
            End If
            Await AddIntegerFieldDefaultValue("PrepTicketLog", "PrepPrinterId", 1)
            Await AddIntegerFieldDefaultValue("PrepTicketLog", "ReprintCount", 0)

            Await AddBooleanField("Permissions", "AllowPrepReprint")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowPrepReprint", 0)
            ' Every role loses prep reprint first; the update at the end grants it back to the two
            ' manager roles.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowPrepReprint = 0")

            Await mAdo.SqlExecuteAsync("Update uiTicketButtons Set Description = 'Reprint Prep', ButtonCaption ='Reprint Prep', Disable = 0, ButtonImageId =112 Where ButtonId = 7")
            Await mAdo.SqlExecuteAsync("Update uiTicketButtons Set ButtonCaption = 'Reprint Receipt' Where ButtonId = 6")

            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowPrepReprint = 1 Where (Permission = 'General Manager') or (Permission = 'Restaurant Owner')")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
