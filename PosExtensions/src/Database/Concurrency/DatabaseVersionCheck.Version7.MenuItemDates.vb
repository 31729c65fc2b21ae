' Adds TimeOn and TimeOff date columns with default values to RegularMenu, BarMenu and PizzaSizes,
' then sets every existing row's times to midnight. A second method adds two 100-length varchar
' fields to CreditCardTransactions and blanks them. Each method logs any exception instead of
' rethrowing it.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Builders
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Private Async Function AddMenuItemDateTimeFields() As Task
            Try
                ' The steps run one at a time, so each column exists before its default or an
                ' update refers to it.
                Await AddDateField("RegularMenu", "TimeOn")
                Await AddDateField("RegularMenu", "TimeOff")
                Await AddDateFieldDefaultValue("RegularMenu", "TimeOff")
                ' RegularMenu rows are stamped before the TimeOn default is added, while the other
                ' tables get both defaults first.
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set TimeOn='12:00:00 AM', TimeOff='12:00:00 AM'")
                Await AddDateFieldDefaultValue("RegularMenu", "TimeOn")
                Await AddDateField("BarMenu", "TimeOn")
                Await AddDateFieldDefaultValue("BarMenu", "TimeOn")
                Await AddDateField("BarMenu", "TimeOff")
                Await AddDateFieldDefaultValue("BarMenu", "TimeOff")
                Await mAdo.SqlExecuteAsync("Update BarMenu Set TimeOn='12:00:00 AM', TimeOff='12:00:00 AM'")
                Await AddDateField("PizzaSizes", "TimeOn")
                Await AddDateFieldDefaultValue("PizzaSizes", "TimeOn")
                Await AddDateField("PizzaSizes", "TimeOff")
                Await AddDateFieldDefaultValue("PizzaSizes", "TimeOff")
                Await mAdo.SqlExecuteAsync("Update PizzaSizes Set TimeOn='12:00:00 AM', TimeOff='12:00:00 AM'")
                ' Nothing here adds these columns to MenuCategories, so this update depends on
                ' them already being there.
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set TimeOn='12:00:00 AM', TimeOff='12:00:00 AM'")
            Catch ex As Exception
                ' A failing step skips the rest of the method, but changes made before it stay
                ' applied.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function AddMercuryCreditFields() As Task
            Try
                Await DatabaseHelpers.AddVarCharField("CreditCardTransactions", "MPAcqRefData", 100)
                Await DatabaseHelpers.AddVarCharField("CreditCardTransactions", "MPRecordNo", 100)
                ' Existing rows are set to an empty string so the new columns hold '' on old
                ' transactions.
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set MPAcqRefData = ''")
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set MPRecordNo = ''")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class

End Namespace
