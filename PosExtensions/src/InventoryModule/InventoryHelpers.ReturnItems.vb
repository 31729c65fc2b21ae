Imports LormeTia
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Data.Entity
Imports PosExtensions.Common
Imports SettingsHelpers
Imports LormeTia.POS.Tickets
Imports Microsoft.VisualBasic

Namespace InventoryModule
Partial Public Class InventoryHelpers
    ''' <summary>
    ''' Spreads a returned quantity back over this item's received batches. Errors are logged and
    ''' rethrown, so the caller can tell that the batches may not have changed.
    ''' </summary>
    Private Shared Async Function UpdateInventoryReceivedQtyRemaining(inventoryItemId As Integer, qtyReturned As Double) As Task
        Try
            Dim sSql As String = ""
            Dim qtySpent As Double = 0.00
            ' Only the ten newest receipts are visited, newest first. Any quantity still owed
            ' after the tenth row is not placed anywhere.
            sSql = "Select Top 10 InventoryReceivedId, QtyReceived, QtyRemaining From InventoryReceived " &
                            "Where InventoryItemId = @InventoryItemId Order By InventoryReceivedId Desc"

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                Await cn.OpenAsync()
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.Parameters.AddWithValue("@InventoryItemId", inventoryItemId)
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If reader IsNot Nothing Then
                            Dim qtyReceived As Double = 0.00
                            Dim qtyRemaining As Double = 0.00
                            Dim inventoryReceivedId As Integer = 0
                            Dim qtyToApply As Double = 0.00
                            While Await reader.ReadAsync()
                                ' qtySpent adds up what the newer batches have already taken back.
                                ' Once the whole returned quantity is placed, the method stops.
                                If (qtyReturned - qtySpent) > 0 Then
                                    ' Get the values from the record
                                    qtyReceived = DbHelpers.DoubleOrDefault(reader("QtyReceived"))
                                    qtyRemaining = DbHelpers.DoubleOrDefault(reader("QtyRemaining"))
                                    inventoryReceivedId = DbHelpers.IntOrDefault(reader("InventoryReceivedId"))

                                    ' If qtyReceived is greater than currentRemaining add the entry.qtyUsed to currentRemaining
                                    ' Else if qtyReceived is less than currentRemaining set qtyRemaining to qtyReceived
                                    If qtyReceived >= qtyRemaining + (qtyReturned - qtySpent) Then
                                        ' This batch has room for everything still owed, so it
                                        ' takes the rest and the walk ends. Example: received 10,
                                        ' remaining 7, returning 2 with nothing spent yet leaves
                                        ' remaining at 9.
                                        sSql = "Update InventoryReceived Set QtyRemaining = QtyRemaining + " & (qtyReturned - qtySpent).ToString(CultureInfo.InvariantCulture) &
                                            " Where InventoryReceivedId = " & inventoryReceivedId
                                        Await mAdo.SqlExecuteAsync(sSql)
                                        Exit While
                                    Else
                                        ' Otherwise this batch is filled back to its received
                                        ' quantity and the rest is carried to the next older
                                        ' batch. Example: received 10, remaining 8, returning 5
                                        ' puts 2 here, so qtySpent becomes 2 and 3 is still owed.
                                        qtyToApply = qtyReceived - qtyRemaining
                                        sSql = "Update InventoryReceived Set QtyRemaining = QtyRemaining + " & qtyToApply.ToString(CultureInfo.InvariantCulture) &
                                            " Where InventoryReceivedId = " & inventoryReceivedId
                                        Await mAdo.SqlExecuteAsync(sSql)
                                        qtySpent += qtyToApply
                                    End If
                                Else
                                    Return
                                End If
                            End While
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When a sale is re-opened by a refund command or void command
    ''' we need to return all of the items used in that sale to the
    ''' InventoryReceived table. This method handles that task. This
    ''' also includes updates to the InventoryUsage table.
    ''' </summary>
    ''' <param name="ticketDetailsId">The ticketDetailsId of all the sales to reopen or delete</param>
    ''' <param name="deleteUsageEntry">Default is false, which results in qtyUsed being zero</param>
    Public Shared Async Function ReturnItemsToInventory(ticketDetailsId As Integer, Optional deleteUsageEntry As Boolean = False, Optional ticketId As Integer = 0) As Task(Of Boolean)
        Try
            ' We will collect all of the data needed to save the inventory
            ' audit log entries in this local variable so that we don't waste
            ' time since the Save method will immediately return. We will 
            ' then save the inventory audit log records at the very end of this
            ' method.
            Dim auditLogEntries As New List(Of InventoryAuditLogInfo)

            ' All inventory items used for this ItemId
            Dim sSql As String = "Select InventoryItemId, QtyUsed " &
                                "From InventoryUsage Where TicketDetailsId = @TicketDetailsId"
            ' This connection stays open while the reader runs. Each restock opens its own
            ' connection.
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.Parameters.AddWithValue("@TicketDetailsId", ticketDetailsId)
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If reader IsNot Nothing Then
                            Dim inventoryItemId As Integer = 0
                            Dim qtyUsed As Double = 0.00
                            While reader.Read()
                                inventoryItemId = DbHelpers.IntOrDefault(reader("InventoryItemId"))
                                qtyUsed = DbHelpers.DoubleOrDefault(reader("QtyUsed"))

                                ' Update inventoryReceived with the qtyRemaining
                                Await UpdateInventoryReceivedQtyRemaining(inventoryItemId, qtyUsed)

                                ' Create the audit log record
                                auditLogEntries.Add(New InventoryAuditLogInfo With {.InventoryItemId = inventoryItemId,
                                        .Quantity = qtyUsed,
                                        .Application = "Pos",
                                        .Method = "ReturnItemsToInventory",
                                        .TableName = "InventoryReceived",
                                        .UserId = 0,
                                        .Notes = "Return items to inventory for order " & ticketId &
                                        " (TicketDetailsId=" & ticketDetailsId & ")",
                                        .TimeStamp = Now
                                        })
                            End While
                        End If
                    End Using
                End Using
            End Using

            ' If deleteUsageEntry is true, then we simply delete the entries
            ' in the InventoryUsage table associated with this order.
            ' If false, then we update the qtyUsed column to zero.
            If deleteUsageEntry Then
                ' The statement is only built here. It runs after every audit entry has been
                ' saved.
                sSql = "Delete From InventoryUsage Where TicketDetailsId = " & ticketDetailsId
                ' This entry covers all usage rows of the ticket line, so it carries no item id or
                ' quantity.
                auditLogEntries.Add(New InventoryAuditLogInfo With {.InventoryItemId = 0,
                                        .Quantity = 0,
                                        .Application = "Pos",
                                        .Method = "ReturnItemsToInventory",
                                        .TableName = "InventoryUsage",
                                        .UserId = 0,
                                        .Notes = "Delete all inventory usage entries for order " & ticketId &
                                        " (TicketDetailsId=" & ticketDetailsId & ")",
                                        .TimeStamp = Now
                                        })
            Else
                sSql = "Update InventoryUsage Set QtyUsed = 0, Cost = 0 " &
                        "Where TicketDetailsId = " & ticketDetailsId
                auditLogEntries.Add(New InventoryAuditLogInfo With {.InventoryItemId = 0,
                                        .Quantity = 0,
                                        .Application = "Pos",
                                        .Method = "ReturnItemsToInventory",
                                        .TableName = "InventoryUsage",
                                        .UserId = 0,
                                        .Notes = "Set all inventory usage entries to zero for order " & ticketId &
                                        " (TicketDetailsId=" & ticketDetailsId & ")",
                                        .TimeStamp = Now
                                        })
            End If

            ' Save all of the audit log entries
            For Each entry In auditLogEntries
                Await SaveInventoryAuditLogInfo(entry)
            Next

            ' Erase the auditLogEntries variable because we are done with it
            auditLogEntries = Nothing

            ' Execute the sql to update or delete the usage records
            Await mAdo.SqlExecuteAsync(sSql)
            ' True means nothing threw here. A restock that failed inside
            ' UpdateInventoryReceivedQtyRemaining is logged there and ends in False.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Restocks or audit entries written before the failure are not undone.
            Return False
        End Try
    End Function

    Public Shared Async Function InventoryItem(id As Integer) As Task(Of Inventory)
        Try
            Using c As New AppDBContext
                ' Gives Nothing when no item has this id. The context is disposed before the
                ' caller receives the entity.
                Return Await c.InventoryItems.FirstOrDefaultAsync(Function(x) x.InventoryId = id)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' Also reached after a logged error, so Nothing does not tell a missing item from a failed
        ' lookup.
        Return Nothing
    End Function
End Class
End Namespace
