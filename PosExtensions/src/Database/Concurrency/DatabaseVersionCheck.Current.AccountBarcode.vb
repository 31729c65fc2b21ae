' Widens CustomerAccounts.CardBarcode to nvarchar(100) after awaiting DropConstraintsOnTable on
' that table, logging any exception instead of rethrowing it.
Imports System.Data.SqlClient
Imports PosExtensions.Database.Builders
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        Public Async Function UpdateCustomerAccountBarcodeField() As Task
            Try
                Await DropConstraintsOnTable("CustomerAccounts")
                Await mAdo.SqlExecuteAsync("Alter Table CustomerAccounts Alter Column [CardBarcode] [nvarchar](100)")
            Catch ex As Exception
                ' The exception is swallowed, so callers always see the task complete.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class

End Namespace
