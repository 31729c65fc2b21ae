' Four schema-upgrade steps add columns to the Tickets and TimeSheet tables. Each step adds a
' column, gives it a default of 0 for rows inserted later, then updates existing rows so none are
' left null. Every step catches its own exceptions and writes them to the error log, so no
' exception leaves the step. They share the partial class's column helpers and its mAdo
' connection.
Imports PosExtensions.Database.DataEntities
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddTicketsTableDeliveryChargeField() As Task
        Try

            Await AddDoubleColumn("Tickets", "DeliveryCharge")
            Await AddIntegerFieldDefaultValue("Tickets", "DeliveryCharge", 0)
            Await mAdo.SqlExecuteAsync("Update Tickets Set DeliveryCharge = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddTicketsTableManualGratuityFields() As Task
        Try
            Await AddIntegerField("Tickets", "GratuityTypeID")
            Await AddIntegerFieldDefaultValue("Tickets", "GratuityTypeID", 0)
            Await mAdo.SqlExecuteAsync("Update Tickets Set GratuityTypeID = 0")

            ' The check means a later run, after the column is already gone, skips the drop
            ' instead of failing.
            If Await DatabaseHelpers.ColumnExists("Tickets", "MandatoryGratuity") Then
                ' The constraint is removed first, since a column still bound to a constraint
                ' cannot be dropped.
                Await DropConstraint("Tickets", "MandatoryGratuity")
                Await DropField("Tickets", "MandatoryGratuity")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddTicketsTableSurchargeField() As Task
        Try
            Await AddDoubleColumn("Tickets", "SurchargeAmount")
            Await AddIntegerFieldDefaultValue("Tickets", "SurchargeAmount", 0)
            Await mAdo.SqlExecuteAsync("Update Tickets Set SurchargeAmount = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddTimeSheetIsClockedOutBooleanField() As Task
        Try


            Await AddBooleanField("TimeSheet", "IsClockedOut")
            Await AddIntegerFieldDefaultValue("TimeSheet", "IsClockedOut", 0)
            ' Existing rows are backfilled from ShiftEnd: a row with no shift end gets 0, and a
            ' row with a shift end gets 1.
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set IsClockedOut = 0 Where (ShiftEnd Is Null)")
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set IsClockedOut = 1 Where (Not(ShiftEnd Is Null))")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
