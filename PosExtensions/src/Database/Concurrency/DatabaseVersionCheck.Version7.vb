' Adds columns to menu categories, permissions and bar modifiers; each step creates the column,
' then fills existing rows through mAdo.SqlExecuteAsync. Any exception is written to ErrorLog and
' swallowed, so a failed step skips its remaining statements while the caller carries on.
Imports SettingsHelpers
Imports PosExtensions.Database.DatabaseHelpers
Imports LormeTia

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddAlwaysShowBarModifiersField() As Task
        Try
            Await AddBooleanField("MenuCategories", "AlwaysShowBarModifiers")
            ' The default covers rows added later, and the update below sets existing rows to 1.
            Await AddIntegerFieldDefaultValue("MenuCategories", "AlwaysShowBarModifiers", 1)
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set AlwaysShowBarModifiers = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddBackOfficeStartScreenPermission() As Task
        Try
            ' Only this step checks for the column first, so running it again does not copy over
            ' permissions already edited.
            If Await ColumnExists("Permissions", "ShowBackOfficeStartScreen") = False Then
                Await AddBooleanField("Permissions", "ShowBackOfficeStartScreen")
                Await AddIntegerFieldDefaultValue("Permissions", "ShowBackOfficeStartScreen", 1)
                Await mAdo.SqlExecuteAsync("Update Permissions Set [ShowBackOfficeStartScreen] = [ShowBackOfficeStatusBar]")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddBarModifierLanguageFields() As Task
        Try
            Await AddVarCharField("BarOptionals", "Language2", 64)
            ' The second-language name starts as a copy of the existing name, as PrepTextLanguage2
            ' does from PrepText below.
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set [Language2]=[BarOptionalName]")
            Await AddVarCharField("BarOptionals", "PrepTextLanguage2", 64)
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set [PrepTextLanguage2]=[PrepText]")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
