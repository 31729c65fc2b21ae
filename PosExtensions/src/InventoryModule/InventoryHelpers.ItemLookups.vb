' Loads one inventory category, unit, supplier or aisle by key, or the latest received-stock
' entries, each through its own AppDBContext that is disposed when its Using block ends. Every
' method logs any exception through ErrorLog and returns Nothing instead of throwing, so callers
' get Nothing both when no row matches and when a query fails.
Imports System.Data.Entity
Imports System.Drawing.Imaging
Imports LormeTia
Imports PosExtensions.CustomerModule
Imports SettingsHelpers
Imports System.Security.Cryptography
Imports PosExtensions.PointOfSaleCustomers
Imports PosExtensions.SharedInventory
Imports PosExtensions.PointOfSaleInventory

Namespace InventoryModule
Partial Public Class InventoryHelpers
#Region "Inventory Data"

    Public Shared Async Function InventoryCategory(id As Integer) As Task(Of InventoryCategory)
        Try

            Using db As New AppDBContext
                ' FirstOrDefaultAsync gives Nothing when no category has this id; the await sits
                ' inside Using so the context stays open while the query runs.
                Return Await db.InventoryCategories.FirstOrDefaultAsync(
                             Function(x) x.InventoryCategoryId = id)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' Reached only after an exception, since a successful query returns from inside the Using
        ' block.
        Return Nothing
    End Function

    Public Shared Async Function InventoryUnit(id As Integer) As Task(Of InventoryUnit)
        Try

            Using db As New AppDBContext
                Return Await db.InventoryUnits.FirstOrDefaultAsync(
                             Function(x) x.InventoryUnitId = id)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    Public Shared Async Function InventorySupplier(id As Integer) As Task(Of Supplier)
        Try

            Using db As New AppDBContext
                Return Await db.Suppliers.FirstOrDefaultAsync(
                             Function(x) x.SupplierId = id)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    Public Shared Async Function InventoryAisle(id As Integer) As Task(Of InventoryAisle)
        Try
            Dim db = New AppDBContext
            ' Using an existing variable still disposes db when the block exits.
            Using db
                Return Await db.InventoryAisles.FirstOrDefaultAsync(
                             Function(x) x.AisleId = id)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    Public Shared Async Function InventoryHistoryReceived(rowCount As Integer) As _
        Task(Of IEnumerable(Of InventoryReceived))

        Try

            Using db As New AppDBContext

                ' Sorting by TimeDateStamp descending before Take means a rowCount of 10 yields
                ' the ten most recent receipts, and a rowCount of 0 yields an empty list.
                Return (Await db.InventoryReceived.OrderByDescending(
                    Function(x) x.TimeDateStamp).Take(rowCount).ToListAsync).ToList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

        Return Nothing
    End Function

#End Region

End Class
End Namespace
