' Adds schema for QuickBooks sync logging, order-recall permissions and menu item flags, using the
' shared mAdo connection and the column helpers of the partial class. Each method wraps its steps
' in one Try, so the first failing statement skips the rest of that method, is logged through
' ErrorLog and is not rethrown to the caller.
Imports Welsanex2
Imports SettingsHelpers
Imports System.Data.SqlClient

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddQuickBooksFields() As Task
        Try
            ' The table is created only when absent, but the default-value calls below run every
            ' time, so they also reach tables made before those defaults existed.
            If Not Await TableExists("QBUpdateLog") Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE QBUpdateLog(QBUpdateLogId INT IDENTITY Primary Key, UpdateType Int, BusinessDayStart DateTime2, BusinessDayEnd DateTime2, QBReceiptId Int, StatusCode Int, StatusDescription VarChar(200), TimeDateStamp DateTime2, TxnId VarChar(50))")
            End If
            Await AddIntegerFieldDefaultValue("QBUpdateLog", "QBReceiptId", 0)
            Await AddIntegerFieldDefaultValue("QBUpdateLog", "StatusCode", 0)
            Await AddIntegerFieldDefaultValue("QBUpdateLog", "UpdateType", 0)
            Await AddDateFieldDefaultValue("QBUpdateLog", "BusinessDayStart")
            Await AddDateFieldDefaultValue("QBUpdateLog", "BusinessDayEnd")

            Await AddIntegerFieldDefaultValue("QBUpdateLog", "QBReceiptId", 0)
            Await AddIntegerFieldDefaultValue("QBUpdateLog", "QBReceiptId", 0)
            'Add DateTimeStamp Default Value
            Await mAdo.SqlExecuteAsync("ALTER TABLE QBUpdateLog ADD CONSTRAINT DF_QBUpdateLog_TimeDateStamp DEFAULT (GetDate()) FOR TimeDateStamp")

        Catch er As Exception
            ErrorLog.WriteErrorLog(er)
        End Try
    End Function

    Private Async Function AddRecallSettledAndArchivedPermissions() As Task
        Try
            Await AddBooleanField("Permissions", "DisplaySettledOrders")
            ' This runs on every call, so it resets DisplaySettledOrders to 1 for every
            ' Permissions row each time, not only after the column is added.
            Await mAdo.SqlExecuteAsync("Update Permissions Set DisplaySettledOrders = 1")
            Await AddBooleanField("Permissions", "DisplayArchivedOrders")
            Await mAdo.SqlExecuteAsync("Update Permissions Set DisplayArchivedOrders = 1")

        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Function

    Private Async Function AddRegularItemExcludeFromDiscountsField() As Task
        Try
            Await AddBooleanField("RegularMenu", "ExcludeFromDiscounts")
            ' The default covers rows inserted later, and the Update below sets existing rows to
            ' 0.
            Await AddIntegerFieldDefaultValue("RegularMenu", "ExcludeFromDiscounts", 0)
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set ExcludeFromDiscounts = 0")

        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Function

    Private Async Function AddRegularMenuOnlineOrderingFields() As Task
        Try
            ' Because the add and the Update are inside this check, existing SpecialsList values
            ' are reset to 0 only when the column is first created.
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "SpecialsList") Then
                Await AddBooleanField("RegularMenu", "SpecialsList")
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set SpecialsList=0")
            End If
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "NewItemsList") Then
                Await AddBooleanField("RegularMenu", "NewItemsList")
                Await mAdo.SqlExecuteAsync("Update RegularMenu Set NewItemsList=0")
            End If

        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Function

End Class
End Namespace
