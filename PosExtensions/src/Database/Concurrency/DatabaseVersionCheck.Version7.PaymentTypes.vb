' Schema upgrade steps for one database version. One step gives each order type its own
' exact-change-for-cash flag and deletes the matching location-level boolean setting. The other
' adds a text description to each transaction type and fills it for fixed ids. Within each step,
' the column must be added before the statements that read or write it. Every exception is logged
' and not rethrown, so a failed step returns normally to its caller.
Imports PosExtensions.Database.Concurrency
Imports PosExtensions.Helpers
Imports PosExtensions.Database.Objects
Imports SettingsHelpers
Imports PosExtensions.Database.Getters
Imports PosExtensions.Database.Setters
Imports LormeTia


Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck


#Region "Update table versions"

        Private Async Function AddOrderTypeExactChangeCashField() As Task
            Try

                Await AddBooleanField("OrderTypes", "UseExactChangeForCash")

                ' Runs after the column is added, since it targets the column that AddBooleanField
                ' just created.
                Await AddIntegerFieldDefaultValue("OrderTypes", "UseExactChangeForCash", 0)

                ' Sets every existing row to 0 explicitly, so old order types start with the flag
                ' off whatever the default covers.
                Await mAdo.SqlExecuteAsync("Update OrderTypes Set UseExactChangeForCash = 0")

                ' Removes the location-wide setting row keyed 'UseExactChangeForCashButton' once
                ' the per-order-type column exists.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey ='UseExactChangeForCashButton'")

            Catch ex As Exception
                ' Statements that already ran stay applied, because nothing here rolls them back.
                Call ErrorLog.WriteErrorLog(ex)
            End Try
        End Function


        Private Async Function AddPaymentTypeDescriptions() As Task
            Try

                ' The width "50" must fit every description written below; the longest, 'Gift
                ' Certificate' or 'Foreign Currency', is 16 characters.
                Await DatabaseHelpers.AddVarCharField("TransactionTypes", "Description", "50")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Cash' Where TransactionTypeId = 1")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Credit Card' Where TransactionTypeId = 2")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Debit Card' Where TransactionTypeId = 3")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Gift Card' Where TransactionTypeId = 4")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Gift Certificate' Where TransactionTypeId = 5")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Room Charge' Where TransactionTypeId = 6")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Foreign Currency' Where TransactionTypeId = 7")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'House Account' Where TransactionTypeId = 8")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Comp' Where TransactionTypeId = 9")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Cash Bank' Where TransactionTypeId = 10")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Cash Refund' Where TransactionTypeId = 11")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Credit Refund' Where TransactionTypeId = 12")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Check' Where TransactionTypeId = 13")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Rewards Card' Where TransactionTypeId = 14")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Add Gratuity' Where TransactionTypeId = 15")

                ' Ids 16 and 17 are skipped, so those rows keep whatever the new column holds
                ' after it is added.
                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Manual Credit' Where TransactionTypeId = 18")

                Await mAdo.SqlExecuteAsync("Update TransactionTypes Set Description = 'Account Payment' Where TransactionTypeId = 19")

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region


    End Class

End Namespace
