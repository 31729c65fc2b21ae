' Schema-upgrade steps for DatabaseVersionCheck that add columns to existing tables and give them
' starting values. Each method creates its columns first, then sets defaults or rows through mAdo,
' so creation must precede the statements that use the new columns. Every method logs and swallows
' any exception, ending its remaining statements without failing the caller.
Imports System.Data.SqlClient
Imports PosExtensions.Database
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Seven menu-related tables each get a 50-character dnButtonImagePathFill column, and all
    ''' their existing rows are then set to 'White'.
    ''' </summary>
    Private Async Function AddDotNetButtonImagePathFillStringFields() As Task
        Try
            Await DatabaseHelpers.AddVarCharField("RegularMenu", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("Optionals", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("OptionalLevels", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("BarMenu", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("BarOptionals", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("BarPrep", "dnButtonImagePathFill", 50)
            Await DatabaseHelpers.AddVarCharField("MenuCategories", "dnButtonImagePathFill", 50)

            ' If any column addition above throws, the Catch skips the remaining additions and
            ' every update.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update Optionals Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update OptionalLevels Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarMenu Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarOptionals Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update BarPrep Set dnButtonImagePathFill = 'White'")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set dnButtonImagePathFill = 'White'")
        Catch ex As Exception
            ' The returned task completes normally even when the step stopped partway.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddEventPricingDates() As Task
        Try
            Await AddDateField("EventPricing", "StartDateTime")
            Await AddDateField("EventPricing", "FinishDateTime")

            Await AddIntegerField("EventPricing", "SpecialType")
            Await AddIntegerFieldDefaultValue("EventPricing", "SpecialType", 0)
            Await AddBooleanField("EventPricing", "ShowOnManagerScreen")
            Await AddIntegerFieldDefaultValue("EventPricing", "ShowOnManagerScreen", 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddForeignCurrencyReceiptField() As Task
        Try
            Await AddBooleanField("ForeignCurrency", "ShowOnReceipt")
            Await AddIntegerFieldDefaultValue("ForeignCurrency", "ShowOnReceipt", 0)
            ' Existing ForeignCurrency rows are also set to 0 explicitly, which the EventPricing
            ' step does not do.
            Await mAdo.SqlExecuteAsync("Update ForeignCurrency Set ShowOnReceipt = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
