' Schema upgrade steps that each add a column to TicketDetails, TimeSheet or Transactions and fill
' existing rows, logging any exception rather than rethrowing so the caller carries on. Two of the
' steps first check whether the column already exists.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Database.Concurrency


Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    Private Async Function AddTicketDetailsInventoryAddedQtyField() As Task
        Try
            Await AddDoubleColumn("TicketDetails", "InventoryAddedQty")
            Await AddIntegerFieldDefaultValue("TicketDetails", "InventoryAddedQty", 0)
            ' Turns the old flag into a quantity: a line with Quantity 3 and InventoryAdded = 1
            ' gets InventoryAddedQty = 3, and a line with InventoryAdded = 0 gets 0.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set InventoryAddedQty = 0 Where InventoryAdded = 0")
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set InventoryAddedQty = [Quantity] Where InventoryAdded = 1")

            ' Both updates above read InventoryAdded, so they must finish before the old column's
            ' constraint and then the column itself are removed.
            Await DropConstraint("TicketDetails", "InventoryAdded")
            Await DropField("TicketDetails", "InventoryAdded")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddTicketDetailsIsSpecialPriceField() As Task
        Try

            ' Checking first means that running this step again does not add the column a second
            ' time.
            Dim exists = Await DatabaseHelpers.ColumnExists("TicketDetails", "IsSpecialPrice")
            If Not exists Then
                Await AddBooleanField("TicketDetails", "IsSpecialPrice")
                Await mAdo.SqlExecuteAsync("Update TicketDetails Set IsSpecialPrice = 0")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddTimeSheetTipableSalesField() As Task
        Try
            Await AddDoubleColumn("TimeSheet", "TipableSales")
            Await AddIntegerFieldDefaultValue("TimeSheet", "TipableSales", 0)
            Await mAdo.SqlExecuteAsync("Update TimeSheet Set TipableSales = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddTransactionExtendedInfoField() As Task
        Try
            Dim exists = Await DatabaseHelpers.ColumnExists("Transactions", "ExtendedInfo")
            If Not exists Then
                Await DatabaseHelpers.AddVarCharColumn("Transactions", "ExtendedInfo", 100)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
