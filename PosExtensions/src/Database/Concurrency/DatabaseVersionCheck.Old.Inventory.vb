' Inventory schema upgrade steps that each add a column and, where needed, fill it for existing
' rows. All three log exceptions to ErrorLog instead of rethrowing, so a failed step does not stop
' the caller's later steps.
Imports System.Threading.Tasks
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddInventoryPermissions() As Task
        Try
            ' Each update runs whenever this method runs, not only when the column is new, so
            ' running it again sets all three flags back to 1 on every Permissions row.
            Await AddBooleanField("Permissions", "AllowInventorySettings")
            Dim strQUery As String
            strQUery = "Update Permissions Set AllowInventorySettings = 1"
            Await mAdo.SqlExecuteAsync(strQUery)

            Await AddBooleanField("Permissions", "AllowInventoryReceive")
            strQUery = "Update Permissions Set AllowInventoryReceive = 1"
            Await mAdo.SqlExecuteAsync(strQUery)

            Await AddBooleanField("Permissions", "AllowInventoryCount")
            strQUery = "Update Permissions Set AllowInventoryCount = 1"
            Await mAdo.SqlExecuteAsync(strQUery)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddInventoryUsageUserIdField() As Task
        Try
            ' The whole block is skipped when UserId already exists, so existing values are not
            ' reset to 0 on a rerun.
            If Await DatabaseHelpers.ColumnExists("InventoryUsage", "UserId") = False Then
                Await AddIntegerField("InventoryUsage", "UserId")
                Await AddIntegerFieldDefaultValue("InventoryUsage", "UserId", 0)
                Dim strQUery As String
                ' Sets existing rows to 0 explicitly, matching the default given to the column
                ' just above.
                strQUery = "Update InventoryUsage Set UserId = 0"
                Await mAdo.SqlExecuteAsync(strQUery)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddLabelPrintersTicketDetailsField() As Task
        Try
            ' Unlike the other steps, no existing rows are filled after this column is added.
            Await DatabaseHelpers.AddVarCharColumn("TicketDetails", "LabelPrinters", 5)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
