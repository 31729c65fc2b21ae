' Holds inventory queries that each open their own AppDBContext and log exceptions instead of
' throwing them.
Imports LormeTia
Imports System.Data.Entity
Imports System.Threading.Tasks
Imports SettingsHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers

    Public Shared Async Function InventoryRecipeItemCount(itemTypeId As Integer, itemId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' Counts assignment rows that match both the item type and the item id; on any
                ' error the Catch returns 0, the same value as no matching rows.
                Return Await db.InventoryItemAssignments.Where(Function(x) x.ItemTypeId.Value = itemTypeId AndAlso x.ItemId.Value = itemId).CountAsync
            End Using
        Catch ex As Exception
            ex.WriteErrorLog
            Return 0
        End Try
    End Function

#Region "Quantity In Stock"

    Public Async Function QuantityInStock(menuCategoryId As Integer) As Task

        Try
            Using db As New AppDBContext

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region

End Class
End Namespace
