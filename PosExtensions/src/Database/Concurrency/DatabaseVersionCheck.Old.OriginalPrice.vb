' Upgrade steps for the database version check: each async method changes the schema or data
' through mAdo and shared helpers. The column steps add a column, set its default and then fill
' existing rows. Another step deletes obsolete SMS settings rows. Each method catches any
' exception and writes it to the error log, so the caller goes on, but the rest of that method's
' statements are skipped.
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports PosExtensions.Utilities

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddOriginalPriceTicketDetailsField() As Task
        Try
            ' If this insert throws, the column add, default and backfill below do not run.
            Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, AutoPrintEndOfDay, Disable) Values (19, 'PRICE CHANGES', 19, 19, 0, 0)")

            Await AddDoubleColumn("TicketDetails", "OriginalPrice")

            Await AddIntegerFieldDefaultValue("TicketDetails", "OriginalPrice", 0)

            ' Copies each existing ticket's current Price into OriginalPrice; rows added later get
            ' the default 0 instead.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set OriginalPrice = [Price]")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DeleteTwilioSettings() As Task
        Try
            ' The pattern matches every key starting with Twilio in each of the three settings
            ' tables; the later patterns have no wildcard, so they match single keys.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey Like 'Twilio%'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey Like 'Twilio%'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey Like 'Twilio%'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey Like 'SmsReplyToPhone'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey Like 'SMSPhoneRulesPrefix'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey Like 'SMSEmailSuffix'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey Like 'SMSMethod'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey Like 'SMSPhoneRulesMethod'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddPermissionsShowOnServerTransferListField() As Task
        Try
            ' The column is added only when it is absent, so running this step again does not add
            ' it twice.
            If Not Await DatabaseHelpers.ColumnExists("Permissions", "DisplayOnTransferList") Then
                Await AddBooleanField("Permissions", "DisplayOnTransferList")
            End If

            ' The numeric setting ServerPermissionId falls back to 0; if it is 3, the statement
            ' becomes "... Where PermissionId = 3".
            Await mAdo.SqlExecuteAsync("Update Permissions Set DisplayOnTransferList = 1 Where PermissionId = " & Await MiscUtilities.GetNumeric("ServerPermissionId", 0))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddPhoneNumberTypeField() As Task
        Try
            Await AddBooleanField("CustomerDetails", "PhoneNumberType")

            Await AddIntegerFieldDefaultValue("CustomerDetails", "PhoneNumberType", 0)

            ' Sets PhoneNumberType to 0 on every existing customer row, matching the default set
            ' just above.
            Await mAdo.SqlExecuteAsync("Update CustomerDetails Set PhoneNumberType = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
