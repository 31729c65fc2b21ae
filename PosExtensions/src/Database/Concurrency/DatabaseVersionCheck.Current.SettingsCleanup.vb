' Applies three database upgrade steps using the class's shared mAdo connection helper. The first
' adds a CreditCardFees column to Transactions and zeroes it on recent rows. The second makes two
' setting types their own parents and deletes obsolete cloud identifier settings. The third
' removes label printer settings from the string, numeric and boolean settings tables. Each step
' logs and swallows its own exceptions, so a failure never propagates to whoever awaits it.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Concurrency.DatabaseVersionCheck
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddTransactionsCreditCardFeesField() As Task
        Try
            Await AddDoubleColumn("Transactions", "CreditCardFees")

            ' Only the 5000 rows with the highest TransactionId are set to 0; for example, with
            ' IDs 1 to 12000, IDs 7001 to 12000 get 0 and older rows are left as the new column
            ' created them.
            Await mAdo.SqlExecuteAsync($"UPDATE Transactions " &
                                       $"SET CreditCardFees = 0 " &
                                       $"WHERE TransactionId " &
                                       $"IN (SELECT TOP 5000 TransactionId FROM Transactions ORDER BY " &
                                       $"TransactionId DESC) ")

        Catch ex As Exception
            ' Because the error is only logged, a failure after the column is added leaves the
            ' column in place without the backfill.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function DeleteUnusedCloudSettings() As Task
        Try

            ' Types 18 and 20 each get their own id as ParentCategoryId, so each becomes its own
            ' parent.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set ParentCategoryId=LocationSettingsTypeId " &
                                       "Where LocationSettingsTypeId=18 or LocationSettingsTypeId=20")

            ' No location filter is applied, so these keys are removed for every location at once.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric " &
                                       "Where SettingKey='MerchantId' or SettingKey='StoreId' Or " &
                                       "SettingKey='CloudServiceMerchantId' or SettingKey='CloudServiceStoreId'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey='SiteID'")


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function DeleteUnusedLabelPrinterSettings() As Task
        Try

            ' Each key is a separate statement inside one Try, so a throw skips every later
            ' delete. A rerun finds no matching rows and affects nothing.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'LabelPrintTopLine1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'LabelPrintTopLine2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'LabelPrintBottomLine1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'LabelPrintBottomLine2'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'LabelPrinterLineFeedsTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'LabelPrinterLineFeedsBottom'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintCustomerInfoTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintOrderTotalDue'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintItemCount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintOrderTypeTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintOrderTypeBottom'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintCustomerInfoBottom'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrinterNameTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintDateTimeTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LabelPrintDateTimeBottom'")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
