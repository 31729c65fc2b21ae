' Inventory bookkeeping for point-of-sale orders: builds audit records, gives stock back to
' received lots when an order is returned, records received lots and usage, derives a fallback
' unit cost, and removes item assignments. ReturnToInventory ties the pieces together: for each
' assigned ticket line it updates the received quantity and then writes an audit entry built by
' FormatAuditLogInfo. The insert, update and delete helpers build SQL text by concatenation and
' run it through mAdo. The readers open their own connections from ConnString(False). Every method
' catches its own exceptions, logs them under its own name and returns a neutral value (False, 0,
' Nothing or an empty string) instead of throwing.
Imports LormeTia
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Sync.DbSyncHelpers
Imports SettingsHelpers.ErrorLog
Imports SettingsHelpers.ConnectionString
Imports PosExtensions.FileSystemHelpers
Imports System.Threading.Tasks
Imports System.Data.Common
Imports System.ComponentModel
Imports PosExtensions.Utility

Namespace InventoryModule
    Partial Public Class InventoryHelpers

        ''' <summary>
        ''' Returns a fixed CSS block for HTML tables: Consolas font, collapsed borders, full width,
        ''' padded cells and shading on even rows. If anything throws, the error is logged and an
        ''' empty string comes back, so the caller still gets a string.
        ''' </summary>
        Private Shared Function HtmlTableStyle() As String
            Try
                Return "<style>" &
                        "table {" &
                        "font-family: consolas;" &
                        "border-collapse: collapse;" &
                        "width: 100%;" &
                        "}" &
                        "td, th {" &
                        "border: 1px solid #dddddd;" &
                        "text-align: left;" &
                        "padding: 8px;" &
                        "}" &
                        "tr:nth-child(even) {" &
                        "background-color:    #dddddd;" &
                        "}" &
                        "</style>"
            Catch ex As Exception
                WriteErrorLog(ex, "HtmlTableStyle")
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Copies the arguments into an audit record and stamps it with local time (Now), IsSynced
        ''' False so it counts as not yet synced, and a fresh RowGuid on every call. On failure it
        ''' logs and returns Nothing, which ReturnToInventory passes straight to
        ''' SaveInventoryAuditLogInfo.
        ''' </summary>
        Public Shared Function FormatAuditLogInfo(inventoryItemId As Integer, quantity As Double, tableName As String, application As String, method As String, userId As Integer, notes As String) As InventoryAuditLogInfo
            Try
                Return New InventoryAuditLogInfo With {.InventoryItemId = inventoryItemId, .Quantity = quantity, .TableName = tableName, .Application = application, .Method = method, .UserId = userId, .Notes = notes, .TimeStamp = Now, .IsSynced = False, .RowGuid = Guid.NewGuid}
            Catch ex As Exception
                WriteErrorLog(ex, "FormatAuditLogInfo")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns True once every row of the order has been read. Returns False if the query, an
        ''' update or an audit write throws, and rows handled before the failure keep their changes.
        ''' </summary>
        Public Shared Async Function ReturnToInventory(orderId As Integer) As Task(Of Boolean)
            Try
                Dim sql As String
                ' Inner joins require an assignment, an inventory row and an order type, so ticket
                ' lines with no assignment yield no rows. A line assigned to several inventory
                ' items yields one row per item.
                sql = "SELECT TicketDetails.TicketDetailsId, TicketDetails.TimeDateStamp, TicketDetails.Quantity AS TicketDetailsQty, "
                sql += "TicketDetails.ItemTypeId, TicketDetails.ItemId, TicketDetails.InventoryAdjust, "
                sql += "TicketDetails.InventoryAddedQty As TicketDetailsInventoryAddedQty, "
                sql += "InventoryItemAssignments.Quantity AS QtyUsed, Inventory.InventoryId, Tickets.TicketId, Tickets.UserId, "
                sql += "Inventory.CarryOutOnly, OrderTypes.ChargeTakeoutContainers "
                sql += "FROM (Tickets INNER JOIN ((TicketDetails INNER JOIN InventoryItemAssignments "
                sql += "ON (TicketDetails.ItemTypeId = InventoryItemAssignments.ItemTypeId) AND "
                sql += "(TicketDetails.ItemId = InventoryItemAssignments.ItemId)) INNER JOIN Inventory "
                sql += "ON InventoryItemAssignments.InventoryId = Inventory.InventoryId) ON Tickets.TicketId = "
                sql += "TicketDetails.TicketId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
                sql += "WHERE Tickets.TicketId = " & orderId
                Dim dt As SqlDataReader
                Using cn As New SqlConnection(ConnString(False))
                    cn.Open()
                    Using cmd As New SqlCommand(sql, cn)
                        dt = Await cmd.ExecuteReaderAsync
                        Using dt
                            Do While Await dt.ReadAsync
                                Dim ticketDetailsId As Integer = IntOrDefault(dt("TicketDetailsId"), 0)
                                Dim inventoryId As Integer = IntOrDefault(dt("InventoryId"), 0)
                                Dim qtyUsed As Double = DoubleOrDefault(dt("QtyUsed"), 0)
                                ' Fallbacks passed for null columns are: adjust factor 1,
                                ' ChargeTakeoutContainers True and CarryOutOnly False, so a row
                                ' with missing flags is still eligible for return.
                                Dim inventoryAdjust As Double = DoubleOrDefault(dt("InventoryAdjust"), 1)
                                Dim chargeTakeoutContainers As Boolean = BoolOrDefault(dt("ChargeTakeoutContainers"), True)
                                Dim carryOutOnly As Boolean = BoolOrDefault(dt("CarryOutOnly"), False)
                                Dim inventoryAddedQty As Double = DoubleOrDefault(dt("TicketDetailsInventoryAddedQty"), 0)
                                ' What the data service's inventory run took for the line (its InventoryAddedQty
                                ' at the assigned quantity and adjust factor, a carry-out-only item only where
                                ' the order type charges takeout containers) goes back to the item's received
                                ' lots. For example, 2 added at 0.5 and adjust 1 gives back 1.
                                Dim qtyReturned As Double = inventoryAddedQty * qtyUsed * inventoryAdjust
                                ' A zero quantity skips both writes. A carry-out-only row on an
                                ' order type whose ChargeTakeoutContainers is False is also
                                ' skipped. For example, CarryOutOnly True with charging False
                                ' fails both sides of the OrElse, while any row that is not
                                ' carry-out-only passes.
                                If qtyReturned <> 0 AndAlso (chargeTakeoutContainers OrElse Not carryOutOnly) Then
                                    ' The update is awaited before the audit entry, so the log is
                                    ' written only if the update did not throw. The entry carries
                                    ' user 0, and its notes name the order and ticket line.
                                    Await UpdateInventoryReceivedQtyRemaining(inventoryId, qtyReturned)
                                    Await SaveInventoryAuditLogInfo(FormatAuditLogInfo(inventoryId, qtyReturned, "InventoryReceived", "Pos", "ReturnToInventory", 0, "Return to inventory for order " & orderId & " (TicketDetailsId=" & ticketDetailsId & ")"))
                                End If
                            Loop
                            cmd.Dispose()
                            dt.Close()
                            cn.Close()
                            cn.Dispose()
                        End Using
                    End Using
                End Using
                Return True
            Catch ex As Exception
                WriteErrorLog(ex, "ReturnToInventory")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Str writes doubles with a period decimal separator whatever the culture, so 2.5 enters
        ''' the SQL as " 2.5". TimeDateStamp is taken from the server's GetDate. A Nothing invoice
        ''' number becomes an empty literal, and embedded single quotes are doubled so the value
        ''' stays one literal: ab'c becomes 'ab''c'.
        ''' </summary>
        Public Shared Async Function AddInventoryReceivedEntry(inventoryItemId As Integer, qtyReceived As Double, qtyRemaining As Double, unitCost As Double, userId As Integer, supplierId As Integer, invoiceNumber As String) As Task(Of Boolean)
            Try
                Await mAdo.SqlExecuteAsync("Insert Into InventoryReceived (InventoryItemId, QtyReceived, QtyRemaining, UnitCost, UserId, SupplierId, TimeDateStamp, InvoiceNumber) " &
                    "Values (" & inventoryItemId.ToString & ", " & Str(qtyReceived) & ", " & Str(qtyRemaining) & ", " & Str(unitCost) & ", " & userId.ToString & ", " & supplierId.ToString & ", " & "GetDate(), " & "'" & If(invoiceNumber, "").Replace("'", "''") & "' " & ")")
                Return True
            Catch ex As Exception
                WriteErrorLog(ex, "AddInventoryReceivedEntry")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes one usage row for a ticket line with the server's GetDate time and Archived 0.
        ''' The quantity and cost go through Str, as in AddInventoryReceivedEntry.
        ''' </summary>
        Public Shared Async Function AddInventoryUsageEntry(ticketDetailsId As Integer, inventoryItemId As Integer, qtyUsed As Double, itemCost As Double, userId As Integer) As Task(Of Boolean)
            Try
                Dim sql As String = "Insert Into InventoryUsage (InventoryItemId, TicketDetailsId, QtyUsed, Cost, UserId, TimeStamp, Archived) "
                sql += "Values (" & inventoryItemId & ", " & ticketDetailsId & ", " & Str(qtyUsed) & ", " & Str(itemCost) & ", " & userId & ", GetDate(), 0)"
                Await mAdo.SqlExecuteAsync(sql)
                Return True
            Catch ex As Exception
                WriteErrorLog(ex, "AddInventoryUsageEntry")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Uses the last row the reader returns. With no matching row, caseCost stays 0 and the
        ''' result is 0.
        ''' </summary>
        Public Shared Async Function DefaultInventoryItemUnitCost(inventoryItemId As Integer) As Task(Of Double)
            'This intended to be used to get a unit cost when an inventory item is received without a cost. In that case, we use what's listed in inventory for the cost of it's container: CaseCost / (ItemsPerPack * PacksPerCase)
            Try
                Dim ds As SqlDataReader
                Dim caseCost As Double = 0
                Dim itemsPerPack As Double = 0
                Dim packsPerCase As Double = 0
                Dim sql As String = "Select CaseCost, ItemsPerPack, PacksPerCase From Inventory Where InventoryId = " & inventoryItemId
                Using cn As New SqlConnection(ConnString(False))
                    cn.Open()
                    Using cmd As New SqlCommand(sql, cn)
                        ds = Await cmd.ExecuteReaderAsync
                        Using ds
                            Do While Await ds.ReadAsync
                                caseCost = DoubleOrDefault(ds("CaseCost"), 0)
                                ' Null pack counts fall back to 1. With CaseCost 12, a null
                                ' ItemsPerPack and PacksPerCase 4, the unit cost is 12 / 4 = 3.
                                itemsPerPack = DoubleOrDefault(ds("ItemsPerPack"), 1)
                                packsPerCase = DoubleOrDefault(ds("PacksPerCase"), 1)
                            Loop
                            Dim itemUnitCost As Double
                            ' A non-positive case cost or pack product gives 0 instead of
                            ' dividing, which also avoids dividing by zero. For example, CaseCost
                            ' 24, 6 items per pack and 4 packs per case give 24 / 24 = 1.
                            If caseCost > 0 And (itemsPerPack * packsPerCase) > 0 Then itemUnitCost = caseCost / (itemsPerPack * packsPerCase) Else itemUnitCost = 0
                            cmd.Dispose()
                            ds.Close()
                            cn.Close()
                            cn.Dispose()
                            ' Returning from inside the Using blocks still disposes them. A caught
                            ' error also returns 0, so callers cannot tell a failure from an item
                            ' with no cost.
                            Return itemUnitCost
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                WriteErrorLog(ex, "DefaultInventoryItemUnitCost")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Deletes every assignment row for this item type and menu item pair. Returns True even
        ''' when no row matched, and False only when the delete throws.
        ''' </summary>
        Public Shared Async Function DeleteInventoryAssignmentByMenuItemId(itemTypeId As Integer, menuItemId As Integer) As Task(Of Boolean)
            Try
                Await mAdo.SqlExecuteAsync("Delete From InventoryItemAssignments Where ItemTypeId = " & itemTypeId & " And ItemId = " & menuItemId)
                Return True
            Catch ex As Exception
                WriteErrorLog(ex, "DeleteInventoryAssignmentByMenuItemId")
                Return False
            End Try
        End Function

    End Class
End Namespace
