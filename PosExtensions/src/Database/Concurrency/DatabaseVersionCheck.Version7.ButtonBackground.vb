' Adds a 50-character text column for a button background colour to eight menu and option tables,
' then sets that column to 'DarkSlateGray' on every existing row. All the columns are created
' before any update runs. Any exception stops the remaining steps and is logged rather than passed
' on.
Imports PosExtensions.Database.Ado
Imports PosExtensions.Database.Concurrency.DatabaseHelpers
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "Version Seven"


    Private Async Function AddDotNetButtonBackgroundStringFields() As Task
        Try


            ' Every column must exist before the updates below refer to it.
            Await AddVarCharField("RegularMenu", "dnButtonBackground", 50)
            Await AddVarCharField("OptionalGroups", "dnBackground", 50)
            Await AddVarCharField("Optionals", "dnButtonBackground", 50)
            Await AddVarCharField("OptionalLevels", "dnButtonBackground", 50)
            Await AddVarCharField("BarMenu", "dnButtonBackground", 50)
            Await AddVarCharField("BarOptionals", "dnButtonBackground", 50)
            Await AddVarCharField("BarPrep", "dnButtonBackground", 50)
            Await AddVarCharField("MenuCategories", "dnButtonBackground", 50)

            ' With no WHERE clause, each row in the table is overwritten.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set dnButtonBackground = 'DarkSlateGray'")
            ' OptionalGroups uses dnBackground, matching the column added for it above.
            Await mAdo.SqlExecuteAsync("Update OptionalGroups Set dnBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update Optionals Set dnButtonBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update OptionalLevels Set dnButtonBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set dnButtonBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set dnButtonBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update BarPrep Set dnButtonBackground = 'DarkSlateGray'")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set dnButtonBackground = 'DarkSlateGray'")


        Catch ex As Exception
            ' The error is swallowed, so the caller's await completes normally even when later
            ' tables are left unchanged.
            ex.WriteErrorLog
        End Try
    End Function

#End Region

End Class
End Namespace
