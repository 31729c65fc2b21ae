' Schema upgrade steps that add permission, second-language and discount-exclusion columns to
' existing tables, with each step logging its own exception instead of throwing it to the caller.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddBackOfficeCloudPermission() As Task
        Try
            Await AddBooleanField("Permissions", "AllowBackOfficeCloud")
            ' Sets the new flag to 1 on every existing Permissions row, so all current permission
            ' sets gain cloud access.
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBackOfficeCloud = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddBackOfficeDeletePermission() As Task
        Try
            ' Checking first means the update that grants the right to every row runs only when
            ' the column is newly added.
            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowBackOfficeDelete") Then
                Await AddBooleanField("Permissions", "AllowBackOfficeDelete")
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBackOfficeDelete = 1")
            End If
            ' Void is checked separately, so it is still added when the delete column already
            ' exists.
            If Not Await DatabaseHelpers.ColumnExists("Permissions", "AllowBackOfficeVoid") Then
                Await AddBooleanField("Permissions", "AllowBackOfficeVoid")
                Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBackOfficeVoid = 1")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTicketDetailsLanguage2Field() As Task
        Try
            ' Holds item names of up to 100 characters.
            Await AddNVarCharField("TicketDetails", "ItemNameLanguage2", 100)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddBarItemExcludeFromDiscountsField() As Task
        Try
            Await AddBooleanField("BarMenu", "ExcludeFromDiscounts")
            ' The default of 0 leaves newly inserted items included in discounts; the update below
            ' applies the same value to existing rows.
            Await AddIntegerFieldDefaultValue("BarMenu", "ExcludeFromDiscounts", 0)
            Await mAdo.SqlExecuteAsync("Update BarMenu Set ExcludeFromDiscounts = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
