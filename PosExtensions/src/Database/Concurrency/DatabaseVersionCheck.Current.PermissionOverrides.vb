' Schema upgrade steps for the local SQL database, each sending raw SQL text through
' mAdo.SqlExecuteAsync. They create label printer, reservation and permission override tables, add
' and backfill columns, and register an end-of-day report. Every step wraps its statements in a
' Try whose Catch only writes to ErrorLog, so a failed statement ends that step quietly and the
' caller carries on. Within a step the statements run in order, and later ones rely on earlier
' ones, such as inserting rows only after their table exists.
Imports System.Data.SqlClient
Imports PosExtensions.Database.DataModels
Imports PosExtensions.Utility
Imports SettingsHelpers
Imports GoogleApi

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddLabelPrintersDeviceSettingsTable() As Task

        Try

            Dim sql = "Create Table LabelPrinterDeviceSettings (Id Int Identity Primary Key, LabelPrinterId Int, "
            sql += "PrinterName NVarChar(255), FriendlyName NVarChar(255), IsEnabled Bit, FontName NVarChar(50), FontSize Int, FontBold Bit, Template NVarChar(2000), "
            sql += "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), RowGuid UniqueIdentifier Default NewId())"

            Await mAdo.SqlExecuteAsync(sql)

            ' Seeds five disabled printer slots; for i = 2 the row gets LabelPrinterId 2 and both
            ' names 'Label Printer 2', with an empty template until the update below.
            For i = 1 To 5
                sql = "Insert Into LabelPrinterDeviceSettings (LabelPrinterId, PrinterName, FriendlyName, IsEnabled, FontName, FontSize, FontBold, Template, StoreId, IsSynced, MerchantId) " _
                                & "Values (" & i & ", 'Label Printer " & i & "', 'Label Printer " & i & "', 0, 'Consolas', 12, 1, '', '', 0, '')"
                Await mAdo.SqlExecuteAsync(sql)
            Next

            ' With no Where clause this sets the template on every row, which at this point are
            ' the five just inserted; the SampleLabelTemplate text is spliced inside a
            ' single-quoted literal.
            sql = "Update LabelPrinterDeviceSettings Set Template = '" & SampleLabelTemplate() & "'"

            Await mAdo.SqlExecuteAsync(sql)

            ' The print job table is created last, so any exception in the earlier statements
            ' jumps to the Catch and this table is not created.
            sql = "Create Table LabelPrintJobs (Id Int Identity Primary Key, LabelPrinterId Int, Count Int, TimeStamp DateTime2(0), Label NVarChar(4000), IsPrinted Bit, "
            sql += "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), RowGuid UniqueIdentifier Default NewId())"

            Await mAdo.SqlExecuteAsync(sql)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddReservations() As Task

        Try

            ' Dropping any existing Reservations table first means rerunning this step discards
            ' stored reservations and recreates the table empty.
            If Await TableExists("Reservations") = True Then Await DropTable("Reservations")

            Await mAdo.SqlExecuteAsync("Create Table Reservations(ReservationId Int Identity Primary Key, ReservationType Int, " _
                & "FirstName NVarChar(100), LastName NVarChar(100), CustomerId Int, Phone NVarChar(50), " _
                & "Email NVarChar(50), Guests Int, Adults Int, Children Int, Pager NVarChar(10), " _
                & "Notes NVarChar(255), Occasion NVarChar(255), Section NVarChar(255), " _
                & "PreAuthId Int, Confirmed Bit, NoShow Bit, Canceled Bit, Seated Bit, " _
                & "SeatingChartId Integer, Field1 Bit, Field2 Bit, Field3 Bit, Field4 Bit, " _
                & "ReservationDate DateTime2, ConfirmedDateTime DateTime2, " _
                & "TimeDateStamp DateTime2, LastUpdated DateTime2, UserId Int, Archived Bit, " _
                & "StoreId NVarChar(36), IsSynced Bit Default 0, MerchantId NVarChar(36), " _
                & "RowGuid UniqueIdentifier Default NewId())")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddPriceRulesPosStationIdField() As Task

        Try

            Await AddIntegerField("PriceRules", "PosStationId")
            ' Backfills the new column so existing price rules read 0 rather than null.
            Await mAdo.SqlExecuteAsync("Update PriceRules Set PosStationId = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddDiscountsOneTimeField() As Task

        Try

            Await AddBooleanField("Discounts", "OneTime")
            ' Backfills the new flag so existing discounts read as not one-time rather than null.
            Await mAdo.SqlExecuteAsync("Update Discounts Set OneTime = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function AddPermissionOverridesTable() As Task

        Try

            Await mAdo.SqlExecuteAsync("Create Table PermissionOverridesLog (Id Int Identity Primary Key, PosStationId Int, UserId Int, OverrideUserId Int, PermissionName NVarChar(100), " _
                                       & "TimeStamp DateTime2, IsGranted Bit, Archived Bit, RowGuid UniqueIdentifier, IsSynced Bit)")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function InsertPermissionOverridesLogEndOfDayReport() As Task

        Try

            ' Call center installs get no end-of-day report row.
            If StartupParameters.IsCallCenter = True Then Exit Function
            ' Report 26 uses 26 for ReportId, ButtonPosition and ButtonImageId and a new Guid on
            ' each run; nothing here checks whether row 26 already exists.
            Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, AutoPrintEndOfDay, Disable, RowGuid, IsSynced, StoreId) " _
                                       & "Values (26, N'PERMISSION OVERRIDES', 26, 26, 0, 0, '" & Guid.NewGuid.ToString & "', 0, N'')")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
