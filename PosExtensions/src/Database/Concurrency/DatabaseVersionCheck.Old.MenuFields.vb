' Schema upgrade steps for the menu tables, run as async members of DatabaseVersionCheck. Each
' step adds columns and then fills them, either from a location setting or from another column.
' Exceptions are logged rather than rethrown, so any statements that ran before a failure stay
' applied.
Imports System.Data.SqlClient
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports LormeTia

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddMenuCategoriesRowsColumnsFields() As Task
        Try
            Await AddIntegerField("MenuCategories", "VisibleColumns")
            Await AddIntegerFieldDefaultValue("MenuCategories", "VisibleColumns", 3)
            ' Reads the location-wide setting, falling back to 3, so every category keeps the old
            ' global layout; this must run before the setting is deleted below.
            Dim visibleColumns = Await MiscUtilities.GetNumeric("MenuItemsVisibleColumns", 3)
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set VisibleColumns = " & visibleColumns)
            Await AddIntegerField("MenuCategories", "VisibleRows")
            Await AddIntegerFieldDefaultValue("MenuCategories", "VisibleRows", 4)
            Dim visibleRows = Await MiscUtilities.GetNumeric("MenuItemsVisibleRows", 4)
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set VisibleRows = " & visibleRows)
            ' The settings are removed only after both values have been copied into every category
            ' row.
            Await mAdo.SqlExecuteAsync($"Delete From LocationSettingsNumeric Where SettingKey = 'MenuItemsVisibleColumns'")
            Await mAdo.SqlExecuteAsync($"Delete From LocationSettingsNumeric Where SettingKey = 'MenuItemsVisibleRows'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddMenuItemBannerAndWebPriceFields() As Task
        Try
            ' Each column is checked separately, so its backfill runs only when that column is
            ' newly added and never overwrites existing values.
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "RibbonColor") Then
                Await DatabaseHelpers.AddVarCharColumn("RegularMenu", "RibbonColor", 10)
                Await mAdo.SqlExecuteAsync($"Update RegularMenu Set RibbonColor=N'green'")
            End If
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "RibbonText") Then
                Await DatabaseHelpers.AddVarCharColumn("RegularMenu", "RibbonText", 10)
                Await mAdo.SqlExecuteAsync($"Update RegularMenu Set RibbonText=N''")
            End If
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "WebPrice") Then
                Await AddDoubleColumn("RegularMenu", "WebPrice")
                ' New web prices start equal to each item's regular price.
                Await mAdo.SqlExecuteAsync($"Update RegularMenu Set WebPrice=[Price]")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
