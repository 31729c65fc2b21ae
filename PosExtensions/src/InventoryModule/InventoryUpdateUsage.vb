' Records the inventory that sold ticket lines use up. UpdateUsage reads a batch of pending ticket
' lines joined to the inventory items assigned to them. For each pair that needs stock taken, it
' writes an InventoryUsage row and an audit entry, then marks the line as counted. The cost stored
' with each usage row comes from drawing down InventoryReceived lots in turn, or from the average
' received unit cost when no lot has stock left. SQL is built as text, with numbers formatted by
' Str so decimals keep a period whatever the culture. The public InProgress flag stays raised
' while a run is active.
#Region "Imports"

Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common
Imports Microsoft.VisualBasic.Conversion

Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

#End Region

Namespace InventoryModule
Public Class InventoryUpdateUsage
    ''' <summary>
    ''' Set True at the start of UpdateUsage and back to False when it finishes or fails; it is a
    ''' plain flag with no locking.
    ''' </summary>
    Public InProgress As Boolean

#Region "Update Inventory Usage"
    ''' <summary>
    ''' The checks reduce to: update unless the inventory item is carry-out only and the order type
    ''' does not charge takeout containers. For example, CarryOutOnly True with
    ''' ChargeTakeoutContainers False gives False, while any item with CarryOutOnly False gives
    ''' True.
    ''' </summary>
    Private Function InventoryUpdateRequired(orderTypeChargeTakeout As Boolean, inventoryCarryOutOnly As Boolean) As Boolean
        Try
            If Not inventoryCarryOutOnly Then Return True
            If orderTypeChargeTakeout Then If inventoryCarryOutOnly Then Return True
            If Not orderTypeChargeTakeout Then Return False
            Return False
        Catch ex As Exception
            WriteErrorLog(ex, "InventoryUpdateRequired")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each joined row pairs one ticket line with one assigned inventory item, so a line with two
    ''' assigned items yields two rows and two usage entries.
    ''' </summary>
    Public Async Function UpdateUsage() As Task
        Try
            Dim ventilate As Boolean = False
            Dim sql As String
            InProgress = True
            ' Each call handles at most 20 ticket lines, with all their joined rows. Lines it processes get InventoryAddedQty
            ' set to Quantity, so later calls pick up the rest.
            sql = "SELECT TicketDetails.TicketId, TicketDetails.TicketDetailsId, TicketDetails.TimeDateStamp, TicketDetails.Quantity AS TicketDetailsQty, "
            sql += "TicketDetails.ItemTypeId, TicketDetails.ItemId, TicketDetails.PrepText2, TicketDetails.InventoryAdjust, "
            sql += "TicketDetails.InventoryAddedQty As TicketDetailsInventoryAddedQty, "
            sql += "InventoryItemAssignments.Quantity AS QtyUsed, Inventory.InventoryId, Tickets.TicketId, Tickets.UserId, "
            sql += "Inventory.CarryOutOnly, OrderTypes.ChargeTakeoutContainers "
            sql += "FROM (Tickets INNER JOIN ((TicketDetails INNER JOIN InventoryItemAssignments "
            sql += "ON (TicketDetails.ItemTypeId = InventoryItemAssignments.ItemTypeId) AND "
            sql += "(TicketDetails.ItemId = InventoryItemAssignments.ItemId)) INNER JOIN Inventory "
            sql += "ON InventoryItemAssignments.InventoryId = Inventory.InventoryId) ON Tickets.TicketId = "
            sql += "TicketDetails.TicketId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
            ' A NULL InventoryAddedQty counts as nothing counted yet, so new lines qualify.
            sql += "WHERE ((TicketDetails.InventoryAddedQty < TicketDetails.Quantity) Or (TicketDetails.InventoryAddedQty IS NULL)) "
            sql += "AND ((Tickets.Archived = 0) And (Tickets.DrawerReset = 0) And (Tickets.Void = 0))"
            ' The batch is chosen by ticket line, not by joined row, so TOP 20 never splits a
            ' line's items across calls. EXISTS keeps lines with no assigned item out of the
            ' batch, so they never take a slot. With no ORDER BY, the server picks which 20.
            sql += " AND TicketDetails.TicketDetailsId IN (SELECT TOP 20 td.TicketDetailsId FROM (TicketDetails td INNER JOIN Tickets t ON t.TicketId = td.TicketId) "
            sql += "INNER JOIN OrderTypes o ON t.OrderTypeId = o.OrderTypeId "
            sql += "WHERE ((td.InventoryAddedQty < td.Quantity) Or (td.InventoryAddedQty IS NULL)) "
            sql += "AND ((t.Archived = 0) And (t.DrawerReset = 0) And (t.Void = 0)) "
            sql += "AND EXISTS (SELECT 1 FROM InventoryItemAssignments a INNER JOIN Inventory i ON a.InventoryId = i.InventoryId "
            sql += "WHERE a.ItemTypeId = td.ItemTypeId AND a.ItemId = td.ItemId))"
            Using conn As New SqlConnection(ConnString(False))
                conn.Open()
                Using cmd = New SqlCommand(sql, conn)
                    Using reader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync
                            Dim ticketId As Integer = IntOrDefault(reader("TicketId"), 0)
                            Dim ticketDetailsId As Integer = IntOrDefault(reader("TicketDetailsId"), 0)
                            Dim inventoryId As Integer = IntOrDefault(reader("InventoryId"), 0)
                            Dim qtyUsed As Double = DoubleOrDefault(reader("QtyUsed"), 0)
                            ' A NULL adjustment acts as a multiplier of 1, and a NULL
                            ' ChargeTakeoutContainers counts as True, which leaves the decision to
                            ' CarryOutOnly alone.
                            Dim inventoryAdjust As Double = DoubleOrDefault(reader("InventoryAdjust"), 1)
                            Dim userId As Integer = IntOrDefault(reader("UserId"), 0)
                            Dim chargeTakeoutContainers As Boolean = BoolOrDefault(reader("ChargeTakeoutContainers"), True)
                            Dim carryOutOnly As Boolean = BoolOrDefault(reader("CarryOutOnly"), False)
                            Dim ticketDetailsQty As Double = DoubleOrDefault(reader("TicketDetailsQty"), 0)
                            ' A NULL here reads as 0, so the whole line quantity is treated as
                            ' pending.
                            Dim inventoryAddedQty As Double = DoubleOrDefault(reader("TicketDetailsInventoryAddedQty"), 0)
                            Dim prepText As String = StringOrDefault(reader("PrepText2"), "")
                            ' For weighed items, PrepText2 such as "<weight>1.25</weight>"
                            ' replaces the assignment quantity with 1.25. Text that is not numeric
                            ' keeps the assignment quantity.
                            If prepText.Contains("<weight>") Then
                                Dim tempText = prepText.Replace("<weight>", "").Replace("</weight>", "")
                                qtyUsed = If(IsNumeric(tempText), CDbl(tempText), qtyUsed)
                            End If
                            ' A zero product skips the usage entry, but the line is still marked
                            ' as counted below.
                            If qtyUsed * inventoryAdjust <> 0 Then
                                Dim updateInventory As Boolean = InventoryUpdateRequired(chargeTakeoutContainers, carryOutOnly)
                                If updateInventory = True Then
                                    Dim categoryId = IntOrDefault(reader("ItemTypeId"), 0)
                                    ' Only the uncounted part of the line is charged. For Quantity
                                    ' 3 with 1 already counted, QtyUsed 2 and InventoryAdjust 1,
                                    ' that is (3 - 1) * 2 * 1 = 4. Building the text has already
                                    ' reduced the lot quantities by then.
                                    Dim subSql As String = Await BuildInventoryUpdateSql(ticketDetailsId, inventoryId, ((ticketDetailsQty - inventoryAddedQty) * qtyUsed) * inventoryAdjust, ventilate, userId)
                                    sql = subSql
                                    ' The audit entry is written before the insert runs and
                                    ' carries the full line quantity, ticketDetailsQty * qtyUsed *
                                    ' inventoryAdjust, which is 6 in the example above.
                                    Await SaveInventoryAuditLogInfo(FormatAuditLogInfo(inventoryId, (ticketDetailsQty * qtyUsed * inventoryAdjust), "InventoryUsage", "DataService", "RunInventory", 0, "Inventory usage entry for order " & ticketId & " (TicketDetailsId=" & ticketDetailsId & ")"))
                                    Await SqlExecuteAsync(sql)
                                End If
                            End If
                            ' This runs for every joined row, skipped or not, so the line is not
                            ' selected again. With several assigned items, the same value is
                            ' written once per row.
                            sql = "Update TicketDetails Set InventoryAddedQty = " & Str(ticketDetailsQty) & " Where TicketDetailsId = " & ticketDetailsId
                            Await SqlExecuteAsync(sql)
                        Loop
                        reader.Close()
                    End Using
                End Using
            End Using
            ' The reader and connection are already disposed here, so the flag drops only after
            ' all statements of the batch have been issued.
            InProgress = False
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateUsage")
            InProgress = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the insert text instead of running it. The lot quantities are already reduced when
    ''' the text comes back, so lot changes and the usage row are separate statements.
    ''' </summary>
    Private Async Function BuildInventoryUpdateSql(ticketDetailsId As Integer, inventoryItemId As Integer, qtyUsed As Double, returnToInventory As Boolean, userId As Integer) As Task(Of String)
        Try
            ' The cost is the sum of unit costs of the lots drawn, or the average cost times the
            ' quantity when no lot has stock.
            Dim cost = Await GetInventoryItemCostAbdUpdateQuantityRemaining(inventoryItemId, qtyUsed)
            Dim sql As String = "Insert Into InventoryUsage (InventoryItemId, TicketDetailsId, QtyUsed, Cost, UserId, TimeStamp, Archived) "
            sql += "Values (" & inventoryItemId & ", " & ticketDetailsId & ", " & Str(qtyUsed) & ", " & Str(cost) & ", " & userId & ", GetDate(), 0)"
            Return sql
        Catch ex As Exception
            WriteErrorLog(ex, "BuildInventoryUpdateSql")
            ' Errors are logged and produce an empty string instead of insert text.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Consumes received lots with stock left, in the order the query returns them, and adds up
    ''' their cost. For example, needing 5 from lot A (3 left at 2.00) and lot B (10 left at 3.00)
    ''' costs 3 * 2 + 2 * 3 = 12, sets A to 0 and B to 8. If the lots run out first, only the
    ''' available quantity is costed. Errors return the cost of the lots consumed so far.
    ''' </summary>
    Private Async Function GetInventoryItemCostAbdUpdateQuantityRemaining(inventoryItemId As Integer, qtyRequired As Double) As Task(Of Double)
        Dim inventoryItemCost As Double = 0
        Try
            ' Only lots with stock left are read, and they are used in whatever order the server
            ' returns them.
            Dim sql As String = "Select InventoryReceivedId, QtyReceived, QtyRemaining, UnitCost From InventoryReceived Where QtyRemaining > 0 And InventoryItemId = " & inventoryItemId
            Using conn As New SqlConnection(ConnString(False))
                conn.Open()
                Using cmd = New SqlCommand(sql, conn)
                    Using reader = Await cmd.ExecuteReaderAsync
                        ' With no lot in stock, the quantity is priced at the average unit cost
                        ' and no lot changes. For example, an average of 2.50 with 4 needed gives
                        ' 10.
                        If reader.HasRows = False Then
                            Return Await GetDefaultUnitCost(inventoryItemId) * qtyRequired
                        End If
                        Do While Await reader.ReadAsync
                            Dim unitCost As Double = DoubleOrDefault(reader("UnitCost"), 0)
                            Dim qtyRemaining As Double = DoubleOrDefault(reader("QtyRemaining"), 0)
                            Dim receivedId As Integer = IntOrDefault(reader("InventoryReceivedId"), 0)
                            Dim received As Double = DoubleOrDefault(reader("QtyReceived"), 0)

                            ' A zero or negative requirement stops before any lot changes. With
                            ' stock on hand, a negative quantity therefore costs 0.
                            If qtyRequired <= 0 Then Exit Do

                            If qtyRemaining >= qtyRequired Then
                                inventoryItemCost += unitCost * qtyRequired
                                sql = "Update InventoryReceived Set QtyRemaining = " & Str(qtyRemaining - qtyRequired) & " Where InventoryReceivedId = " & receivedId
                                Await SqlExecuteAsync(sql)
                                Return inventoryItemCost
                            Else
                                inventoryItemCost += unitCost * qtyRemaining
                                sql = "Update InventoryReceived Set QtyRemaining = 0 Where InventoryReceivedId = " & receivedId
                                Await SqlExecuteAsync(sql)
                                ' The rest of the requirement moves on to the next lot.
                                qtyRequired -= qtyRemaining
                            End If
                        Loop
                    End Using
                End Using
            End Using
            ' Reached when the lots run out with quantity still needed, or when the requirement
            ' was zero or negative.
            Return inventoryItemCost
        Catch ex As Exception
            WriteErrorLog(ex, "GetInventoryItemCostAbdUpdateQuantityRemaining")
            Return inventoryItemCost
        End Try
    End Function

    Private Async Function GetDefaultUnitCost(inventoryItemId As Integer) As Task(Of Double)
        Try
            ' Averages every receipt of the item, used-up lots included, without weighting by
            ' quantity: lots at 2.00 and 4.00 average 3.00 whatever their sizes.
            Dim sql As String = "Select Avg(UnitCost) From InventoryReceived Where InventoryItemId = " & inventoryItemId
            Dim averageCost As Double = 0
            Using conn As New SqlConnection(ConnString(False))
                Await conn.OpenAsync
                Using cmd = New SqlCommand(sql, conn)
                    Using reader = Await cmd.ExecuteReaderAsync
                        If Not reader Is Nothing Then
                            Do While Await reader.ReadAsync
                                ' An aggregate query gives a single row, so the first read
                                ' returns. With no receipts, Avg yields NULL, which goes to
                                ' DoubleOrDefault with a default of 0.
                                Return DoubleOrDefault(reader(0), 0)
                            Loop
                        End If
                    End Using
                End Using
            End Using
            Return averageCost
        Catch ex As Exception
            WriteErrorLog(ex, "GetDefaultUnitCost")
            ' Nothing converts to 0 for a Double, so on error the caller prices the quantity at 0.
            Return Nothing
        End Try
    End Function

#End Region

End Class
End Namespace
