' Adds and backfills columns for a schema upgrade. One method rebuilds NoSaleLog around a
' NoSaleReasonId column; the other adds optional-group and availability fields and fills NULL
' upcharge columns. Each SQL statement is awaited in turn through mAdo and the shared add-field
' helpers, so statements run strictly in order.
Imports PosExtensions.Database.Models
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddNoSaleLogReasonIdFix() As Task
        Try
            ' The column name starts with a digit, so the DROP statement needs it in brackets.
            If Await DatabaseHelpers.ColumnExists("NoSaleLog", "0SaleReasonId") Then
                Await mAdo.SqlExecuteAsync("ALTER TABLE NoSaleLog DROP COLUMN [0SaleReasonId]")
            End If
            ' The existence check lets this method run again without adding the column twice.
            If Await DatabaseHelpers.ColumnExists("NoSaleLog", "NoSaleReasonId") = False Then
                Await AddIntegerField("NoSaleLog", "NoSaleReasonId")
                Await AddIntegerFieldDefaultValue("NoSaleLog", "NoSaleReasonId", 0)
            End If
            ' This runs whichever branch ran above, so every call empties NoSaleLog.
            Await mAdo.SqlExecuteAsync("Delete From NoSaleLog")
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller carries on; statements that
            ' already ran stay applied.
            ex.WriteErrorLog("AddNoSaleLogReasonIdFix")
        End Try
    End Function

    Private Async Function AddOptionalGroupFields() As Task
        Try
            Await AddIntegerField("OptionalGroups", "OptionalType")
            Await AddIntegerFieldDefaultValue("OptionalGroups", "OptionalType", 1)
            Await AddIntegerField("OptionalGroups", "IngredientsIncluded")
            Await AddIntegerFieldDefaultValue("OptionalGroups", "IngredientsIncluded", 0)
            Await DatabaseHelpers.AddVarCharField("OptionalGroups", "IngredientsPrefix", 10)
            ' These updates give every existing row the same values the defaults name.
            Await mAdo.SqlExecuteAsync("Update OptionalGroups Set OptionalType = 1")
            Await mAdo.SqlExecuteAsync("Update OptionalGroups Set IngredientsIncluded = 0")
            Await mAdo.SqlExecuteAsync("Update OptionalGroups Set IngredientsPrefix = ''")

            Await AddIntegerField("MenuCategories", "Availability")
            Await AddIntegerFieldDefaultValue("MenuCategories", "Availability", 0)
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set Availability = 0")

            Await AddIntegerField("RegularMenu", "Availability")
            Await AddIntegerFieldDefaultValue("RegularMenu", "Availability", 0)
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set Availability = 0")

            Await AddIntegerField("BarMenu", "Availability")
            Await AddIntegerFieldDefaultValue("BarMenu", "Availability", 0)
            Await mAdo.SqlExecuteAsync("Update BarMenu Set Availability = 0")

            ' The counter builds the column names, so i = 3 touches Upcharge3Desc through
            ' Upcharge3Inventory. Only NULL values are replaced.
            For i As Integer = 1 To 6
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set Upcharge" & i & "Desc = 'na' Where Upcharge" & i & "Desc Is Null")
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set Upcharge" & i & "Prefix = 'na' Where Upcharge" & i & "Prefix Is Null")
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set Upcharge" & i & "Suffix = 'na' Where Upcharge" & i & "Suffix Is Null")
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set Upcharge" & i & "Inventory = 1 Where Upcharge" & i & "Inventory Is Null")
            Next

        Catch ex As Exception
            ex.WriteErrorLog("AddOptionalGroupFields")
        End Try
    End Function

End Class
End Namespace
