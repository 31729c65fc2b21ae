' Removes obsolete button and text appearance columns from the menu, optional and category tables
' of the database, as one step of the partial DatabaseVersionCheck class. Every removal is guarded
' by DatabaseHelpers.ColumnExists, so DropColumn runs only for a column that is still reported as
' present, and a second run skips columns already gone. The calls are awaited one after another,
' so each check and drop finishes before the next begins. BarCategoryId is the one column whose
' removal is preceded by an index drop. Any exception ends the whole sequence and is written to
' the error log rather than passed to the caller.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Concurrency.Helpers
Imports PosExtensions.Database.Models
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Runs the table-by-table removals in a fixed order. A table missing some of the columns, for
    ''' example after an earlier run that stopped partway, still loses whichever ones remain.
    ''' </summary>
    Private Async Function DropUnusedAppearanceFields() As Task
        ' A single Try wraps every drop, so the first exception skips all later drops, including
        ' those for other tables. Columns removed before the failure stay removed.
        Try


            ' RegularMenu loses the nine shared appearance columns: colors, caption visibility,
            ' alignment and position, and font size, bold and italic. Each column is checked
            ' separately rather than assuming all nine exist together.
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "ButtonColor") Then Await DropColumn("RegularMenu", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "FontColor") Then Await DropColumn("RegularMenu", "FontColor")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "ShowCaption") Then Await DropColumn("RegularMenu", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "TextAlign") Then Await DropColumn("RegularMenu", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "TextPosition") Then Await DropColumn("RegularMenu", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "ImageAlign") Then Await DropColumn("RegularMenu", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "FontSize") Then Await DropColumn("RegularMenu", "FontSize")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "FontBold") Then Await DropColumn("RegularMenu", "FontBold")
            If Await DatabaseHelpers.ColumnExists("RegularMenu", "FontItalic") Then Await DropColumn("RegularMenu", "FontItalic")

            ' BarMenu loses the same nine columns as RegularMenu, plus BarCategoryId, which needs
            ' extra handling below.
            If Await DatabaseHelpers.ColumnExists("BarMenu", "ButtonColor") Then Await DropColumn("BarMenu", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "FontColor") Then Await DropColumn("BarMenu", "FontColor")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "ShowCaption") Then Await DropColumn("BarMenu", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "TextAlign") Then Await DropColumn("BarMenu", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "TextPosition") Then Await DropColumn("BarMenu", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "ImageAlign") Then Await DropColumn("BarMenu", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "FontSize") Then Await DropColumn("BarMenu", "FontSize")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "FontBold") Then Await DropColumn("BarMenu", "FontBold")
            If Await DatabaseHelpers.ColumnExists("BarMenu", "FontItalic") Then Await DropColumn("BarMenu", "FontItalic")
            ' The column check also guards the index drop, so DropIndex is attempted only while
            ' BarCategoryId still exists. The index's own existence is not checked here.
            If Await DatabaseHelpers.ColumnExists("BarMenu", "BarCategoryId") Then
                ' SQL Server refuses to drop a column that an index still references, so the index
                ' must go first. If DropIndex throws, control jumps to the Catch, and
                ' BarCategoryId and every later column stay in place.
                Await DropIndex("BarMenu", "BarMenu$BAR_MENUBAR_CATEGORY")
                Await DropColumn("BarMenu", "BarCategoryId")
            End If

            ' BarOptionals loses the same nine appearance columns, in the same order as the tables
            ' above.
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "ButtonColor") Then Await DropColumn("BarOptionals", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "FontColor") Then Await DropColumn("BarOptionals", "FontColor")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "ShowCaption") Then Await DropColumn("BarOptionals", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "TextAlign") Then Await DropColumn("BarOptionals", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "TextPosition") Then Await DropColumn("BarOptionals", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "ImageAlign") Then Await DropColumn("BarOptionals", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "FontSize") Then Await DropColumn("BarOptionals", "FontSize")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "FontBold") Then Await DropColumn("BarOptionals", "FontBold")
            If Await DatabaseHelpers.ColumnExists("BarOptionals", "FontItalic") Then Await DropColumn("BarOptionals", "FontItalic")

            ' BarPrep loses the same nine appearance columns.
            If Await DatabaseHelpers.ColumnExists("BarPrep", "ButtonColor") Then Await DropColumn("BarPrep", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "FontColor") Then Await DropColumn("BarPrep", "FontColor")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "ShowCaption") Then Await DropColumn("BarPrep", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "TextAlign") Then Await DropColumn("BarPrep", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "TextPosition") Then Await DropColumn("BarPrep", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "ImageAlign") Then Await DropColumn("BarPrep", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "FontSize") Then Await DropColumn("BarPrep", "FontSize")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "FontBold") Then Await DropColumn("BarPrep", "FontBold")
            If Await DatabaseHelpers.ColumnExists("BarPrep", "FontItalic") Then Await DropColumn("BarPrep", "FontItalic")

            ' OptionalLevels loses the same nine appearance columns.
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "ButtonColor") Then Await DropColumn("OptionalLevels", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "FontColor") Then Await DropColumn("OptionalLevels", "FontColor")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "ShowCaption") Then Await DropColumn("OptionalLevels", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "TextAlign") Then Await DropColumn("OptionalLevels", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "TextPosition") Then Await DropColumn("OptionalLevels", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "ImageAlign") Then Await DropColumn("OptionalLevels", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "FontSize") Then Await DropColumn("OptionalLevels", "FontSize")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "FontBold") Then Await DropColumn("OptionalLevels", "FontBold")
            If Await DatabaseHelpers.ColumnExists("OptionalLevels", "FontItalic") Then Await DropColumn("OptionalLevels", "FontItalic")

            ' Optionals loses the same nine appearance columns.
            If Await DatabaseHelpers.ColumnExists("Optionals", "ButtonColor") Then Await DropColumn("Optionals", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("Optionals", "FontColor") Then Await DropColumn("Optionals", "FontColor")
            If Await DatabaseHelpers.ColumnExists("Optionals", "ShowCaption") Then Await DropColumn("Optionals", "ShowCaption")
            If Await DatabaseHelpers.ColumnExists("Optionals", "TextAlign") Then Await DropColumn("Optionals", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("Optionals", "TextPosition") Then Await DropColumn("Optionals", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("Optionals", "ImageAlign") Then Await DropColumn("Optionals", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("Optionals", "FontSize") Then Await DropColumn("Optionals", "FontSize")
            If Await DatabaseHelpers.ColumnExists("Optionals", "FontBold") Then Await DropColumn("Optionals", "FontBold")
            If Await DatabaseHelpers.ColumnExists("Optionals", "FontItalic") Then Await DropColumn("Optionals", "FontItalic")

            ' OptionalGroups has a single column to remove, BackgroundColor, and none of the nine
            ' shared ones.
            If Await DatabaseHelpers.ColumnExists("OptionalGroups", "BackgroundColor") Then Await DropColumn("OptionalGroups", "BackgroundColor")

            ' MenuCategories uses a different set of nine columns: LargeButtons takes the place of
            ' ShowCaption, and the order differs from the tables above. Apart from the
            ' BarCategoryId index, no drop in this method depends on another, so the order among
            ' these lines is not significant.
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "LargeButtons") Then Await DropColumn("MenuCategories", "LargeButtons")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "ImageAlign") Then Await DropColumn("MenuCategories", "ImageAlign")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "ButtonColor") Then Await DropColumn("MenuCategories", "ButtonColor")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "TextAlign") Then Await DropColumn("MenuCategories", "TextAlign")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "TextPosition") Then Await DropColumn("MenuCategories", "TextPosition")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "FontColor") Then Await DropColumn("MenuCategories", "FontColor")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "FontBold") Then Await DropColumn("MenuCategories", "FontBold")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "FontSize") Then Await DropColumn("MenuCategories", "FontSize")
            If Await DatabaseHelpers.ColumnExists("MenuCategories", "FontItalic") Then Await DropColumn("MenuCategories", "FontItalic")
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the returned Task completes normally
            ' even when only some columns were dropped. A caller cannot tell a partial run from a
            ' full one by awaiting this method.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
