' Holds three schema and data migration steps of the database version check, each issued as SQL
' through mAdo or the class's table and column helpers. Each step catches and logs its own
' exception, and the exception is not rethrown, so the returned task completes normally even when
' the step fails partway. The steps do not depend on one another.
Imports System.Data.SqlClient
Imports PosExtensions.Database
Imports PosExtensions.Database.DatabaseEnums
Imports SettingsHelpers.ErrorLog

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function DropAndRecreateRemoteDisplayLog() As Task

        Try
            ' Dropping the table first discards any existing rows, so the table is rebuilt from
            ' scratch rather than altered.
            If Await TableExists("RemoteDisplayLog") Then

                Await mAdo.SqlExecuteAsync("Drop Table RemoteDisplayLog")

            End If

            ' The second existence check guards the create, so the table and its defaults are
            ' created only when no table of this name remains.
            If Not Await TableExists("RemoteDisplayLog") Then

                'IMPORTANT NOTE: SendBar DATE is not stored in the database. It's therefore not needed.
                Await mAdo.SqlExecuteAsync($"CREATE TABLE RemoteDisplayLog(RemoteDisplayLogId INT IDENTITY PRIMARY KEY, RemoteDisplayId Int, TicketId Int, isOptional Bit, Quantity Int, " &
                     "ItemName nVarchar(20), Price Float, isBumped Bit, isDeleted Bit, ItemId Int, ItemTypeId Int, SendDateTime SmallDateTime, GuestId Int, OrderTypeId Int, " &
                     $"TicketDetailsId Int, BumpedDateTime SmallDateTime, OrderInstruction nVarchar(20), CustomerName nVarchar(20), PhoneNumber nVarchar(20))")

                ' Defaults are added one column at a time after the create, and the four nVarchar
                ' columns get none.
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "RemoteDisplayId", 1)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "TicketId", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "isOptional", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "Quantity", 1)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "Price", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "isBumped", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "isDeleted", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "ItemId", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "ItemTypeId", 0)
                Await AddDateFieldDefaultValue("RemoteDisplayLog", "SendDateTime")
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "GuestId", 1)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "OrderTypeId", 0)
                Await AddIntegerFieldDefaultValue("RemoteDisplayLog", "TicketDetailsId", 0)
                Await AddDateFieldDefaultValue("RemoteDisplayLog", "BumpedDateTime")

            End If
        Catch ex As Exception
            ' Logging without rethrowing lets the caller go on to later steps even if the table
            ' was left half built.
            WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function ExchangeRateFix() As Task

        Try
            ' Dropping and re-adding the column loses every stored rate, and the update below then
            ' sets each existing row's rate to 1.
            Await DropField("ForeignCurrency", "ExchangeRate")

            Await AddDoubleColumn("ForeignCurrency", "ExchangeRate")
            Await mAdo.SqlExecuteAsync("Update ForeignCurrency Set ExchangeRate=1")

            ' This default is added after the update, so it only affects rows inserted later that
            ' give no rate, and those get 0.
            Await AddIntegerFieldDefaultValue("ForeignCurrency", "ExchangeRate", 0)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function HideSettleScreenCashBankPaymentMethod() As Task

        Try

            ' Only this one row changes, and every other transaction type keeps its ShowSettle
            ' value.
            Await mAdo.SqlExecuteAsync("Update TransactionTypes Set ShowSettle = 0 Where TransactionTypeId = 10")

        Catch ex As Exception
            ' Unlike the other two steps, this step passes its own name to the error log.
            WriteErrorLog(ex, "HideSettleScreenCashBankPaymentMethod")
        End Try

    End Function

End Class
End Namespace
