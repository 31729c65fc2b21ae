' Imports QuickBooks bill lines into the local inventory database through Entity Framework.
' SaveQuickBooksInventoryReceived first inserts or updates the inventory item, matched by the
' QuickBooks item id kept in ItemNotes. That step finds or creates the category, aisle, supplier
' and unit rows the item points to. It then adds an InventoryReceived row whose Notes holds the
' bill line id, and that is the value QuickBooksInventoryReceivedExists checks. Each method opens
' its own AppDBContext, so each step commits on its own, and errors are logged and turned into
' False, Nothing or 0 instead of being thrown.
Imports System.Data.Entity
Imports LormeTia
Imports LormeTia.QuickBooksOdbc
Imports LormeTia.QuickBooksOdbc.DTO
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.InventoryModule

Public Class QuickBooksOdbc
    ''' <summary>
    ''' Returns True only when some received row's Notes equals id. A database error is logged and
    ''' gives False, which looks the same to a caller as a line that was never imported.
    ''' </summary>
    Public Shared Async Function QuickBooksInventoryReceivedExists(ByVal id As String) As Task(Of Boolean)

        Try
            Using db As New AppDBContext()
                ' Notes is where SaveQuickBooksInventoryReceived stores billLineItem.Id, so this
                ' is a lookup by QuickBooks bill line id.
                Return Await db.InventoryReceived.AnyAsync(Function(x) x.Notes = id)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "QuickBooksInventoryReceivedExists")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Needs BillLineItem, ItemInventory and Vendor on the dto. A missing one makes a member access
    ''' throw, and the catch returns False.
    ''' </summary>
    Public Shared Async Function SaveQuickBooksInventoryReceived(ByVal dto As SaveInventoryReceivedDTO) As Task(Of Boolean)
        Try
            Dim billLineItem = dto.BillLineItem
            Dim itemInventory = dto.ItemInventory
            Dim vendor = dto.Vendor

            Using db As New AppDBContext()
                ' Runs on its own context and has already committed the item and any lookup rows
                ' before this row is built. On failure it returns Nothing, so reading
                ' addedInventoryItem below throws, and the method returns False while those
                ' committed rows stay.
                Dim addedInventoryItem As Inventory = Await SaveInventoryItemFromPurchase(billLineItem, itemInventory, vendor)

                Dim inventoryreceived As New InventoryReceived
                inventoryreceived.UnitCost = Convert.ToDouble(billLineItem.Cost)
                inventoryreceived.TotalCost = Convert.ToDouble(billLineItem.Amount)
                inventoryreceived.SupplierId = addedInventoryItem.SupplierId
                inventoryreceived.InventoryItemId = addedInventoryItem.InventoryId
                ' The bill id goes into InvoiceNumber, but the line id goes into Notes further
                ' down, because one bill can have several lines and each is imported as its own
                ' received row.
                inventoryreceived.InvoiceNumber = billLineItem.BillId
                inventoryreceived.IsSynced = False

                inventoryreceived.QtyReceived = Convert.ToDouble(billLineItem.Quantity)
                ' Nothing has been drawn from this receipt yet, so remaining starts equal to
                ' received; a quantity of 12 gives 12 and 12.
                inventoryreceived.QtyRemaining = inventoryreceived.QtyReceived
                inventoryreceived.UserId = -1
                inventoryreceived.Notes = billLineItem.Id
                inventoryreceived.TimeDateStamp = Date.Now
                db.InventoryReceived.Add(inventoryreceived)
                ' This save must come before the audit entry is built, because it fills in
                ' InventoryReceivedId, which the audit Notes text quotes.
                Await db.SaveChangesAsync
                Dim inventoryAuditLogInfo As New InventoryAuditLogInfo() With {
                    .InventoryItemId = addedInventoryItem.InventoryId,
                    .UserId = 0,
                    .TimeStamp = Date.Now,
                    .Notes = "Inventory received entry from QuickBooks saved with Id " & inventoryreceived.InventoryReceivedId.ToString,
                    .Quantity = inventoryreceived.QtyReceived.GetValueOrDefault,
                    .Application = "OdbcQuickBooksConnector",
                    .Method = "SaveQuickBooksInventoryReceived",
                    .TableName = "InventoryReceived",
                    .IsSynced = False,
                    .RowGuid = Guid.NewGuid
                    }
                Await InventoryModule.InventoryHelpers.SaveInventoryAuditLogInfo(inventoryAuditLogInfo)
                Await db.SaveChangesAsync

                Return True
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveQuickBooksInventoryReceived")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Inserts or updates the local item for a QuickBooks item and returns the entity with
    ''' InventoryId set, or Nothing if any step throws.
    ''' </summary>
    Private Shared Async Function SaveInventoryItemFromPurchase(ByVal billLineItem As BillLineItem, ByVal itemInventory As ItemInventory, ByVal vendor As Vendor) As Task(Of Inventory)

        Try
            Using db As New AppDBContext
                Dim inventoryitem = New Inventory() With {
                    .ItemName = itemInventory.Name,
                    .ItemNotes = itemInventory.Id
                    }
                ' The QuickBooks parent name becomes the category. Each Verify helper returns 0 on
                ' error, so a failed lookup leaves a foreign key of 0 rather than stopping the
                ' import.
                inventoryitem.InventoryCategoryId = Await VerifyInventoryCategory(itemInventory.ParentName)
                ' A missing or empty site name falls back to "QuickBooks", so all such items share
                ' one aisle.
                Dim inventorySiteName As String = If(billLineItem.InventorySiteName IsNot Nothing AndAlso billLineItem.InventorySiteName.Length > 0, billLineItem.InventorySiteName, "QuickBooks")

                inventoryitem.AisleId = Await VerifyInventoryAisle(inventorySiteName)
                inventoryitem.RetailAisleId = inventoryitem.AisleId
                inventoryitem.SupplierId = Await VerifyInventorySupplier(vendor)
                ' Both supplier columns get the same vendor, since a bill carries only one vendor.
                inventoryitem.SecondarySupplierId = inventoryitem.SupplierId
                inventoryitem.Disable = False
                inventoryitem.InventoryUnitId = Await VerifyInventoryUnit(billLineItem.UnitOfMeasure)
                inventoryitem.CaseCost = 0

                ' With one item per pack and one pack per case, the same barcode can serve as
                ' unit, pack and case SKU below.
                inventoryitem.ItemsPerPack = 1
                inventoryitem.PacksPerCase = 1

                inventoryitem.UnitSKU = itemInventory.BarCode
                inventoryitem.PackSKU = itemInventory.BarCode
                inventoryitem.CaseSKU = itemInventory.BarCode
                inventoryitem.ReorderLevel = Convert.ToDouble(itemInventory.ReorderPoint)
                inventoryitem.MaximumQuantity = Convert.ToDouble(itemInventory.Max)

                inventoryitem.CurrentQuantityEstimate = 0
                inventoryitem.CurrentQuantityActual = 0

                inventoryitem.TimeDateStamp = Date.Now
                inventoryitem.InventoryTypeId = 3

                inventoryitem.QBCurrentDayUsage = 0
                inventoryitem.CarryOutOnly = False
                inventoryitem.CountTime = -1

                ' Matching is by QuickBooks item id, not by name, so a renamed item updates its
                ' existing row. If several rows share the id, only the first is used.
                Dim existingItem = Await db.InventoryItems.FirstOrDefaultAsync(Function(x) x.ItemNotes = inventoryitem.ItemNotes)

                If existingItem Is Nothing Then
                    db.InventoryItems.Add(inventoryitem)
                Else
                    ' Only the columns taken from QuickBooks are marked modified. Quantities, costs,
                    ' counts and other stored data of the existing item are kept.
                    inventoryitem.InventoryId = existingItem.InventoryId
                    ' The loaded row is tracked by this context, and attaching a second object
                    ' with the same key would throw, so it is detached first.
                    db.Entry(existingItem).State = EntityState.Detached
                    ' Attach marks the entity Unchanged, so the UPDATE writes only the properties
                    ' flagged below.
                    db.InventoryItems.Attach(inventoryitem)
                    Dim entry = db.Entry(inventoryitem)
                    entry.Property(Function(x) x.ItemName).IsModified = True
                    entry.Property(Function(x) x.InventoryCategoryId).IsModified = True
                    entry.Property(Function(x) x.AisleId).IsModified = True
                    entry.Property(Function(x) x.RetailAisleId).IsModified = True
                    entry.Property(Function(x) x.SupplierId).IsModified = True
                    entry.Property(Function(x) x.SecondarySupplierId).IsModified = True
                    entry.Property(Function(x) x.InventoryUnitId).IsModified = True
                    entry.Property(Function(x) x.UnitSKU).IsModified = True
                    entry.Property(Function(x) x.PackSKU).IsModified = True
                    entry.Property(Function(x) x.CaseSKU).IsModified = True
                    entry.Property(Function(x) x.ReorderLevel).IsModified = True
                    entry.Property(Function(x) x.MaximumQuantity).IsModified = True
                    entry.Property(Function(x) x.TimeDateStamp).IsModified = True

                End If

                ' For a new item this save fills in InventoryId from the database; for an existing
                ' one the id was copied over from existingItem.
                Await db.SaveChangesAsync

                ' For an existing item the returned object is not the stored row: its quantities
                ' and costs are the defaults set above. The caller reads only InventoryId and
                ' SupplierId.
                Return inventoryitem
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveInventoryItemFromPurchase")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a category by exact name or creates one with markup 1. A found row whose id is not
    ''' above 0 is treated as missing, and an error yields 0.
    ''' </summary>
    Private Shared Async Function VerifyInventoryCategory(ByVal categoryName As String) As Task(Of Integer)

        Try
            Using db As New AppDBContext
                Dim result = Await db.InventoryCategories.FirstOrDefaultAsync(Function(x) x.InventoryCategory1 = categoryName)
                If result IsNot Nothing AndAlso result.InventoryCategoryId > 0 Then
                    Return result.InventoryCategoryId
                End If
                Dim newEntry As New InventoryCategory With {
                    .InventoryCategory1 = categoryName,
                    .Markup = 1,
                    .Disable = False,
                    .IsSynced = False
                    }
                db.InventoryCategories.Add(newEntry)
                Await db.SaveChangesAsync()
                ' The id is read after SaveChangesAsync because that call fills in the generated
                ' key.
                Return newEntry.InventoryCategoryId
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "VerifyInventoryCategory")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same find-or-create pattern as the category, keyed on aisle name. New aisles are front of
    ''' house with sort order 1, and an error yields 0.
    ''' </summary>
    Private Shared Async Function VerifyInventoryAisle(ByVal aisleName As String) As Task(Of Integer)

        Try
            Using db As New AppDBContext
                Dim result = Await db.InventoryAisles.FirstOrDefaultAsync(Function(x) x.AisleName = aisleName)
                If result IsNot Nothing AndAlso result.AisleId > 0 Then
                    Return result.AisleId
                End If
                Dim newEntry As New InventoryAisle With {
                    .AisleName = aisleName,
                    .BackRoom = False,
                    .SortOrder = 1,
                    .Disable = False,
                    .IsSynced = False
                    }
                db.InventoryAisles.Add(newEntry)
                Await db.SaveChangesAsync()
                Return newEntry.AisleId
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "VerifyInventoryAisle")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Suppliers are matched by the QuickBooks vendor id kept in AdditionalNotes, so a renamed
    ''' vendor reuses its row and the stored name is not changed.
    ''' </summary>
    Private Shared Async Function VerifyInventorySupplier(ByVal vendor As Vendor) As Task(Of Integer)

        Try
            Using db As New AppDBContext
                Dim vendorId As String = vendor.Id
                Dim result = Await db.Suppliers.FirstOrDefaultAsync(Function(x) x.AdditionalNotes = vendorId)
                If result IsNot Nothing AndAlso result.SupplierId > 0 Then
                    Return result.SupplierId
                End If
                Dim newEntry As New Supplier With {
                    .Supplier1 = vendor.Name,
                    .IsPreferred = False,
                    .Disable = False,
                    .IsSynced = False,
                    .AdditionalNotes = vendor.Id
                    }
                ' The vendor id is stored in AdditionalNotes on the new row so the next import
                ' finds it by the lookup above.
                db.Suppliers.Add(newEntry)
                Await db.SaveChangesAsync()
                Return newEntry.SupplierId
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "VerifyInventorySupplier")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same find-or-create pattern, keyed on unit name, and an error yields 0.
    ''' </summary>
    Private Shared Async Function VerifyInventoryUnit(ByVal unitName As String) As Task(Of Integer)

        Try
            Using db As New AppDBContext
                Dim result = Await db.InventoryUnits.FirstOrDefaultAsync(Function(x) x.InventoryUnit1 = unitName)
                If result IsNot Nothing AndAlso result.InventoryUnitId > 0 Then
                    Return result.InventoryUnitId
                End If
                Dim newEntry As New InventoryUnit With {
                    .InventoryUnit1 = unitName,
                    .InventoryUnitAbbreviation = unitName.Substring(0, Math.Min(2, unitName.Length)),
                    .PackDescription = "PACK",
                    .CaseDescription = "CASE",
                    .IsSynced = False
                    }
                db.InventoryUnits.Add(newEntry)
                Await db.SaveChangesAsync()
                Return newEntry.InventoryUnitId
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "VerifyInventoryUnit")
        End Try
        Return 0
    End Function
End Class
