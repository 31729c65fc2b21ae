' Looks up and saves inventory records through Entity Framework. Two lookups find a record whose
' notes field holds a given external entry id. Four save functions insert a record whose key is
' zero, or else overwrite the stored row, and then return the key. Each call opens and disposes
' its own context, so calls share no state. Every exception is logged and turned into False or 0,
' so a caller gets the same value for "not found" or "not saved" as for an error.
Imports System.Data.Entity
Imports System.Drawing
Imports LormeTia
Imports SettingsHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers


#Region "Inventory Received"

    Public Shared Async Function InventoryReceivedQuickBooksEntryExists(id As String) As Task(Of Boolean)
        Try
            Using dbContext As New AppDBContext()
                ' The notes text must equal the id exactly, and AnyAsync asks only whether a row
                ' exists without loading one.
                Return Await dbContext.InventoryReceived.Where(Function(x) x.Notes = id).AnyAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InventoryReceivedQuickBooksEntryExists")
            ' A lookup error returns False, the same answer as "no entry".
            Return False
        End Try
    End Function

#End Region


#Region "Inventory Item"

    Public Shared Async Function InventoryItemQuickBooksEntryExists(id As String) As Task(Of Integer)
        Try
            Using dbContext As New AppDBContext()
                ' If several items share the same notes text, the one returned is whichever the
                ' unordered query yields first.
                Dim inventoryItem = Await dbContext.InventoryItems _
                                                        .Where(Function(x) x.ItemNotes = id) _
                                                        .FirstOrDefaultAsync()
                If inventoryItem IsNot Nothing Then
                    Return inventoryItem.InventoryId
                Else
                    Return 0
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InventoryItemQuickBooksEntryExists")
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdateInventoryItem(inventoryItem As Inventory) As Task(Of Integer)
        Try
            Using dbContext As New AppDBContext()
                ' A key of 0 means a new item, and Add queues an insert. If the database generates
                ' the key, SaveChangesAsync writes it back into the object; for example, an item
                ' saved with 0 and given 57 returns 57.
                If inventoryItem.InventoryId = 0 Then
                    dbContext.InventoryItems.Add(inventoryItem)
                Else
                    ' Attaches the passed object and marks every column modified, so all its
                    ' values overwrite the stored row, not just the changed ones.
                    dbContext.Entry(inventoryItem).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                Return inventoryItem.InventoryId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateInventoryItem")
            ' Callers see 0 both for a failed save and for a failed lookup elsewhere in this
            ' class.
            Return 0
        End Try
    End Function

#End Region


#Region "Inventory Category"

    Public Shared Async Function UpdateInventoryCategory(inventoryCategory As InventoryCategory) As Task(Of Integer)
        Try
            Using dbContext As New AppDBContext()
                ' Uses the same zero-key rule as inventory items: 0 inserts, anything else
                ' overwrites the row with that key.
                If inventoryCategory.InventoryCategoryId = 0 Then
                    dbContext.InventoryCategories.Add(inventoryCategory)
                Else
                    dbContext.Entry(inventoryCategory).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                Return inventoryCategory.InventoryCategoryId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateInventoryCategory")
            Return 0
        End Try
    End Function

#End Region

#Region "Inventory Supplier"

    Public Shared Async Function UpdateInventorySupplier(inventorySupplier As Supplier) As Task(Of Integer)
        Try
            Using dbContext As New AppDBContext()
                ' A supplier with SupplierId 0 is inserted, and any other id is treated as an
                ' existing row.
                If inventorySupplier.SupplierId = 0 Then
                    dbContext.Suppliers.Add(inventorySupplier)
                Else
                    dbContext.Entry(inventorySupplier).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                Return inventorySupplier.SupplierId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateInventorySupplier")
            Return 0
        End Try
    End Function

#End Region

#Region "Inventory Unit"

    Public Shared Async Function UpdateInventoryUnit(inventoryUnit As InventoryUnit) As Task(Of Integer)
        Try
            Using dbContext As New AppDBContext()
                ' A unit with a zero key is added, and otherwise the whole entity is marked
                ' modified before saving.
                If inventoryUnit.InventoryUnitId = 0 Then
                    dbContext.InventoryUnits.Add(inventoryUnit)
                Else
                    dbContext.Entry(inventoryUnit).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                Return inventoryUnit.InventoryUnitId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateInventoryUnit")
            Return 0
        End Try
    End Function

#End Region

End Class
End Namespace
