' Adds a 50-character varchar foreground-colour column to eight menu and option tables and sets it
' to 'White' on every row, then resets four location string settings to slate-grey colour names.
' Both methods await their statements one after another. Any exception skips the remaining
' statements and is only written to the error log, so earlier column additions or updates stay in
' place.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Concurrency
Imports SettingsHelpers
Imports Newtonsoft.Json

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddDotNetButtonForegroundStringFields() As Task
        Try

            'Regular Menu
            Await DatabaseHelpers.AddVarCharField("RegularMenu", "dnButtonForeground", 50)
            ' OptionalGroups names its column dnForeground rather than dnButtonForeground, and the
            ' matching update below must use that same name.
            Await DatabaseHelpers.AddVarCharField("OptionalGroups", "dnForeground", 50)
            Await DatabaseHelpers.AddVarCharField("Optionals", "dnButtonForeground", 50)
            Await DatabaseHelpers.AddVarCharField("OptionalLevels", "dnButtonForeground", 50)
            Await DatabaseHelpers.AddVarCharField("BarMenu", "dnButtonForeground", 50)
            Await DatabaseHelpers.AddVarCharField("BarOptionals", "dnButtonForeground", 50)
            Await DatabaseHelpers.AddVarCharField("BarPrep", "dnButtonForeground", 50)

            'Menu Categories
            Await DatabaseHelpers.AddVarCharField("MenuCategories", "dnButtonForeground", 50)

            ' These updates have no Where clause, so every existing row is overwritten with
            ' 'White'. They must run after the column additions above, because the columns have to
            ' exist first.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update OptionalGroups Set dnForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update Optionals Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update OptionalLevels Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarPrep Set dnButtonForeground = 'White'")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set dnButtonForeground = 'White'")

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function SetNewOrderTransactionColors() As Task
        Try

            ' An Update only changes rows whose SettingKey already exists, so a missing key is not
            ' created here.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = 'LightSlateGray' Where SettingKey = 'NewOrderButtons'")
            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = 'DarkSlateGray' Where SettingKey = 'NewOrderBackground'")

            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = 'LightSlateGray' Where SettingKey = 'TransactionButtons'")
            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = 'DarkSlateGray' Where SettingKey = 'TransactionBackground'")

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
