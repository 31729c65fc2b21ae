' Adds an MSLanguageCode column to the Languages table and fills it with a code for each
' LanguageId from 0 to 26, as part of the DatabaseVersionCheck partial class. Every step runs only
' when the column is missing, so a database that already has it is left untouched.
Imports PosExtensions.Database
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Awaits each SQL step in sequence. Any exception from the column check, the column add or an
    ''' update is caught and logged, so the task completes normally and callers never see the
    ''' failure.
    ''' </summary>
    Private Async Function AddMicrosoftLanguageCodeIdField() As Task
        Try
            ' The column's existence is the only guard. If a failure stops this method after the
            ' column is added, later calls skip the rename and all the remaining updates.
            If Not Await DatabaseHelpers.ColumnExists("Languages", "MSLanguageCode") Then
                ' The width of 6 exactly fits the longest value written below, 'zh-CHS'. Any
                ' longer code would need a wider column.
                Await DatabaseHelpers.AddVarCharColumn("Languages", "MSLanguageCode", 6)
                ' This also renames LanguageId 17, the row that later receives 'fa'. It runs only
                ' in this one-time branch.
                Await mAdo.SqlExecuteAsync("Update Languages Set LanguageName = 'PERSIAN' Where LanguageId = 17")
                ' Each update targets a single LanguageId. Ids with no matching row are
                ' unaffected, and ids above 26 keep a null code.
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'en' Where LanguageId = 0")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'es' Where LanguageId = 1")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'fr' Where LanguageId = 2")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'de' Where LanguageId = 3")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'pt' Where LanguageId = 4")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'it' Where LanguageId = 5")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'nl' Where LanguageId = 6")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'el' Where LanguageId = 7")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'ar' Where LanguageId = 8")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'zh-CHS' Where LanguageId = 9")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'ja' Where LanguageId = 10")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'ru' Where LanguageId = 11")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'ko' Where LanguageId = 12")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'tr' Where LanguageId = 13")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'fi' Where LanguageId = 14")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'sv' Where LanguageId = 15")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'ro' Where LanguageId = 16")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'fa' Where LanguageId = 17")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'da' Where LanguageId = 18")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'pl' Where LanguageId = 19")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'cy' Where LanguageId = 20")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'sl' Where LanguageId = 21")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'hu' Where LanguageId = 22")
                ' LanguageIds 23 through 26 all share 'en', the same code as LanguageId 0.
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'en' Where LanguageId = 23")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'en' Where LanguageId = 24")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'en' Where LanguageId = 25")
                Await mAdo.SqlExecuteAsync("Update Languages Set MSLanguageCode = 'en' Where LanguageId = 26")
            End If
        Catch ex As Exception
            ' The error is logged and not rethrown.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
