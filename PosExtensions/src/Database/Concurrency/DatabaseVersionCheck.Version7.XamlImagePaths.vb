' Adds an integer dnImagePathId field to seven menu and bar tables in three passes: the field
' itself, then a default of 0, then an update setting every row to 0. All steps share one Try, so
' the first failure skips every later step.
Imports SettingsHelpers
Imports System.Data.SqlClient
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddButtonXamlImagePathFields() As Task
        Try
            ' The field is added to every table before any default or update, because those later
            ' calls name the same column.
            Await Me.AddIntegerField("RegularMenu", "dnImagePathId")
            Await Me.AddIntegerField("Optionals", "dnImagePathId")
            Await Me.AddIntegerField("OptionalLevels", "dnImagePathId")
            Await Me.AddIntegerField("BarMenu", "dnImagePathId")
            Await Me.AddIntegerField("BarOptionals", "dnImagePathId")
            Await Me.AddIntegerField("BarPrep", "dnImagePathId")
            Await Me.AddIntegerField("MenuCategories", "dnImagePathId")

            Await Me.AddIntegerFieldDefaultValue("RegularMenu", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("Optionals", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("OptionalLevels", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("BarMenu", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("BarOptionals", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("BarPrep", "dnImagePathId", 0)
            Await Me.AddIntegerFieldDefaultValue("MenuCategories", "dnImagePathId", 0)

            ' These Updates have no Where clause, so every row is set to 0, including any row that
            ' already held a value.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update Optionals Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update OptionalLevels Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update BarPrep Set dnImagePathId = 0")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set dnImagePathId = 0")
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the awaited Task still completes
            ' normally after a failed step.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
