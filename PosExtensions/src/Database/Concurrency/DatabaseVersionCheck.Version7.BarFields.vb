' Schema upgrade steps for a partial database version-check class, where each async method adds
' pricing or visibility columns (plus one new table) through the shared mAdo helper and the
' AddBooleanField and AddIntegerFieldDefaultValue methods. Within each method the order is add
' column, attach a default of 0, then update every existing row to 0. Any exception ends that
' method's remaining steps and is only logged, so callers still see the task complete.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports PosExtensions.Database
Imports PosExtensions.Database.Concurrency
Imports SettingsHelpers
Imports PosExtensions.Database.Tables

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Adds both exclusion flags to three menu tables, then creates EventPricing; a failure at any
    ''' step also skips the table creation.
    ''' </summary>
    Private Async Function AddBarSpecialEventExcludeFields() As Task
        Try
            Await AddBooleanField("BarMenu", "ExcludeFromSpecialPricing")
            Await AddBooleanField("BarMenu", "ExcludeFromEventPricing")
            Await AddBooleanField("MenuCategories", "ExcludeFromSpecialPricing")
            Await AddBooleanField("MenuCategories", "ExcludeFromEventPricing")
            Await AddBooleanField("RegularMenu", "ExcludeFromSpecialPricing")
            Await AddBooleanField("RegularMenu", "ExcludeFromEventPricing")

            Await AddIntegerFieldDefaultValue("BarMenu", "ExcludeFromSpecialPricing", 0)
            Await AddIntegerFieldDefaultValue("BarMenu", "ExcludeFromEventPricing", 0)
            Await AddIntegerFieldDefaultValue("MenuCategories", "ExcludeFromSpecialPricing", 0)
            Await AddIntegerFieldDefaultValue("MenuCategories", "ExcludeFromEventPricing", 0)
            Await AddIntegerFieldDefaultValue("RegularMenu", "ExcludeFromSpecialPricing", 0)
            Await AddIntegerFieldDefaultValue("RegularMenu", "ExcludeFromEventPricing", 0)

            ' Sets rows that existed before the columns were added to 0, rather than leaving
            ' whatever the new column gave them.
            Await mAdo.SqlExecuteAsync("Update BarMenu Set ExcludeFromSpecialPricing = 0")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set ExcludeFromEventPricing = 0")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set ExcludeFromSpecialPricing = 0")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set ExcludeFromEventPricing = 0")
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set ExcludeFromSpecialPricing = 0")
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set ExcludeFromEventPricing = 0")

            ' If EventPricing already exists this statement throws, so the three defaults below
            ' are skipped and only the error is logged.
            Await mAdo.SqlExecuteAsync("Create Table EventPricing (EventId INT IDENTITY PRIMARY KEY, EventName VarChar(200), Disable BIT, MenuType Int, AddAmount Float)")
            Await AddIntegerFieldDefaultValue("EventPricing", "Disable", 0)
            Await AddIntegerFieldDefaultValue("EventPricing", "MenuType", 0)
            Await AddIntegerFieldDefaultValue("EventPricing", "AddAmount", 0)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Same add, default and backfill order as above, for a single Hide flag on BarTabs.
    ''' </summary>
    Private Async Function AddBarTabsHideField() As Task
        Try
            Await AddBooleanField("BarTabs", "Hide")
            Await AddIntegerFieldDefaultValue("BarTabs", "Hide", 0)

            Await mAdo.SqlExecuteAsync("Update BarTabs Set Hide = 0")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
