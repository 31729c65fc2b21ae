' Applies schema and data updates to the database, one self-contained async routine per change.
' The schema routines first check whether the table or column is present, so running them again
' leaves the schema unchanged. The settings routine runs fixed UPDATE statements with no check.
' Every routine catches its own exception and writes it to the error log, so a failed step returns
' normally to the caller.
Imports EntityFramework.Extensions
Imports PosExtensions.Database.QueryHelpers
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports LormeTia

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddTicketsCustomerNameField() As Task
        Try
            Using db As New AppDBContext
                ' Without this check, adding the column a second time would throw and only be
                ' logged.
                If Not Await ColumnExists("Tickets", "CustomerName") Then
                    Await AddVarCharColumn("Tickets", "CustomerName", 50)
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function RemoveForeignLanguagesProgramVersionColumn() As Task
        Try
            If Await ColumnExists("ForeignLanguages", "ProgramVersion") Then
                Await DropColumn("ForeignLanguages", "ProgramVersion")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function RemotePrinterMenuItemLineFeedFix() As Task
        Try
            ' These updates run every time and reset the values to 0 again; a key with no matching
            ' row updates nothing and raises no error.
            Await SqlExecuteAsync("Update LocationSettingsBoolean Set SettingValue = 0, LocationSettingsTypeId = 10 Where SettingKey = 'RemotePrinterMenuItemLineFeed'")
            Await SqlExecuteAsync("Update LocationSettingsBoolean Set SettingValue = 0 Where SettingKey = 'RemotePrinterFooterTotalGuests'")
            Await SqlExecuteAsync("Update LocationSettingsBoolean Set SettingValue = 0 Where SettingKey = 'RemotePrinterPrinterName'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddWordFiltersTable() As Task
        Try
            If Not Await TableExists("WordFilters") Then
                ' Only Id is constrained; both text columns allow nulls and hold up to 200
                ' characters.
                Await SqlExecuteAsync("Create Table WordFilters(Id Int Identity Primary Key, SearchText NVarChar(200), ReplaceText NVarChar(200))")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function OrderEventsTable() As Task
        Try
            If Not Await TableExists("OrderEvents") Then
                ' DateTime2(7) stores times to 100-nanosecond precision.
                Await SqlExecuteAsync("Create Table OrderEvents(Id Int Identity Primary Key, TicketId Int, OrderStatusId Int, UserId Int, Notes NVarChar(200), TimeDateStamp DateTime2(7))")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
