' Schema and settings changes for one database version step, each a private async method that runs
' SQL through mAdo. Every method catches any exception and passes it to ErrorLog.WriteErrorLog
' instead of rethrowing, so a failed step does not stop the caller from running later ones.
Imports SettingsHelpers
Imports PosExtensions.Database.Concurrency.DatabaseHelpers

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck
        Private Async Function AddOrderNotesTable() As Task
            Try
                ' If the create fails, for example because OrderNotes already exists, the error is
                ' only logged.
                Await mAdo.SqlExecuteAsync("Create Table OrderNotes(Id Int Identity Primary Key, TicketId Int, Note NVarChar(Max), IsDeleted Bit, DateTimeStamp DateTime2(7))")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function UpdateCallCenterLocationSettingsTypeId() As Task
            Try
                ' Only the description text changes; the row is matched by its fixed
                ' LocationSettingsTypeId.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set SettingTypeDesc = N'Call Center' Where LocationSettingsTypeId = 39")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function UpdateOrderNotesTable() As Task
            Try
                ' The drop must come first because the create reuses the same table name; if the
                ' drop throws, the create is skipped. The new shape has PrinterId in place of
                ' IsDeleted, and no existing rows are carried over.
                Await mAdo.SqlExecuteAsync("Drop Table OrderNotes")
                Await mAdo.SqlExecuteAsync("Create Table OrderNotes(Id Int Identity Primary Key, TicketId Int, Note NVarChar(Max), PrinterId Int, DateTimeStamp DateTime2(7))")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddTicketsOrderStatusField() As Task
            Try
                ' The column is added and backfilled only when the check returns False, so a
                ' repeat run leaves existing OrderStatus values unchanged.
                If Await ColumnExists("Tickets", "OrderStatus") = False Then
                    Await AddIntegerField("Tickets", "OrderStatus")
                    Await mAdo.SqlExecuteAsync("Update Tickets Set OrderStatus = 0")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddCallCenterTicketIdField() As Task
            Try
                ' Call-center installs skip this, so their Tickets table gets no
                ' CallCenterTicketId column from this step.
                If StartupParameters.IsCallCenter() = False Then
                    If Await ColumnExists("Tickets", "CallCenterTicketId") = False Then
                        Await AddIntegerField("Tickets", "CallCenterTicketId")
                        Await mAdo.SqlExecuteAsync("Update Tickets Set CallCenterTicketId = 0")
                    End If
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function ResetPrintTicketVATSubtotalSetting() As Task
            Try
                ' Turns off the VAT subtotal line and resets its caption text at the same time.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set SettingValue = 0 Where SettingKey = 'PrintTicketVATSubtotal'")
                Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = 'Total Before VAT' Where SettingKey = 'TicketTextVATSubtotal'")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function


        Private Async Function UpdateNullCallCenterTicketId() As Task
            Try
                If StartupParameters.IsCallCenter() = False Then
                    ' Fills in 0 for rows whose value is still Null, the same value the column was
                    ' backfilled with when it was added.
                    Await mAdo.SqlExecuteAsync("Update Tickets Set CallCenterTicketId = 0 Where CallCenterTicketId Is Null")
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
    End Class
End Namespace
