' Adds an integer dnImageType column to seven menu and option tables, gives each column a default
' of 0, then sets every existing row to 0. The three groups run in order, and the later groups
' refer to the columns the first group adds. One try block covers all steps, so a failure skips
' whatever remains and is only logged.
Imports PosExtensions.Database
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddButtonImageTypeFields() As Task
        Try
            Await AddIntegerField("RegularMenu", "dnImageType")
            Await AddIntegerField("Optionals", "dnImageType")
            Await AddIntegerField("OptionalLevels", "dnImageType")
            Await AddIntegerField("BarMenu", "dnImageType")
            Await AddIntegerField("BarOptionals", "dnImageType")
            Await AddIntegerField("BarPrep", "dnImageType")
            Await AddIntegerField("MenuCategories", "dnImageType")

            Await AddIntegerFieldDefaultValue("RegularMenu", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("Optionals", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("OptionalLevels", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("BarMenu", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("BarOptionals", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("BarPrep", "dnImageType", 0)
            Await AddIntegerFieldDefaultValue("MenuCategories", "dnImageType", 0)

            ' These updates set existing rows to 0 regardless of what the column held once added.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update Optionals Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update OptionalLevels Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update BarPrep Set dnImageType = 0")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set dnImageType = 0")

        Catch ex As Exception
            ' The exception is not rethrown, so the task completes normally and callers cannot
            ' tell a partial run from a full one.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
