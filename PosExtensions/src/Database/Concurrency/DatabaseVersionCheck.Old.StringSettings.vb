' Removes eight obsolete string settings from the LocationSettingsStrings table, using the mAdo
' helper this partial DatabaseVersionCheck class holds. Each key is deleted by its own awaited
' statement, one after another, so a failure part way stops the remaining deletes.
Imports Newtonsoft.Json
Imports Xamarin.Essentials
Imports LormeTia
Imports PosExtensions.Database
Imports PosExtensions.Database.Concurrency.SystemModels
Imports SettingsHelpers.Enums
Imports ApplicationSettings = SettingsHelpers.ApplicationSettings

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function DeleteUnusedStringSettings() As Task

        Try
            ' A key with no matching row deletes zero rows without raising an error, so running
            ' this again is harmless.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BusinessFax'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RemoteDisplayFontName'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GiftCardWsHost'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GiftCardWsAccountName'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GiftCardWsPassword'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GiftCardWsAccountToken'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GiftCardManagementUrl'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'ScreenFontName'")

        Catch ex As Exception
            ' The exception is only logged, so the function completes normally even when later
            ' deletes never ran.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
