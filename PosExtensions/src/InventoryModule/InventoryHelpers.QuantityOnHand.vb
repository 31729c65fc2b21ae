' Builds two inventory reports by reading SQL Server directly through ADO.NET readers. The first
' sums each item's received lots into an on-hand quantity and stock value, then adds category and
' aisle names from lookup lists loaded beforehand. The second lists received records inside a date
' window, narrowed by record type and optionally by one item. Each method opens its own connection
' from ConnectionString.ConnString(False) and fills missing columns with DbHelpers defaults. On
' any exception each method logs through WriteErrorLog and returns Nothing, so callers must tell
' Nothing apart from an empty list.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.EntityFrameworkCore
Imports PosExtensions.Common
Imports PosExtensions.PosExtensionsDb.Entities
Imports PosExtensions.Utilities
Imports SettingsHelpers
Namespace InventoryModule
Partial Public Class InventoryHelpers


    Public Shared Async Function GetInventoryQuantityOnHandList() As Task(Of IEnumerable(Of InventoryQuantityOnHand))
        Try
            Dim inventoryList As New List(Of InventoryQuantityOnHand)
            ' Both lookup lists are loaded before the query so each row's names resolve in memory
            ' without a query per row.
            Dim inventoryCategories = Await GetInventoryCategoriesList()
            Dim inventoryAisles = Await GetInventoryAislesList()
            Dim sb As String = "SELECT Inventory.InventoryId, Inventory.ItemName, Inventory.ItemsPerPack, Inventory.PacksPerCase, Inventory.CountTime, Inventory.LastCount, Inventory.AisleId, "
            sb &=
                "SUM(InventoryReceived.QtyRemaining) AS SumOfQtyRemaining, SUM(InventoryReceived.QtyRemaining * InventoryReceived.UnitCost) AS QuantityRemainingValue, "
            sb &= "Inventory.ReorderLevel, Inventory.MaximumQuantity, Inventory.InventoryCategoryId "
            ' The LEFT OUTER JOIN keeps items that have no received rows; their sums come back
            ' NULL and are mapped to 0 below.
            sb &= "FROM Inventory LEFT OUTER JOIN InventoryReceived ON Inventory.InventoryId = InventoryReceived.InventoryItemId "
            ' SQL Server requires every selected non-aggregated column in the GROUP BY, so a
            ' column added to the SELECT must be added here too.
            sb &=
                "GROUP BY Inventory.ItemName, Inventory.ItemsPerPack, Inventory.PacksPerCase, Inventory.CountTime, Inventory.LastCount, Inventory.ReorderLevel, Inventory.MaximumQuantity, "
            sb &= "Inventory.InventoryId, Inventory.AisleId, Inventory.InventoryCategoryId ORDER BY Inventory.ItemName"
            Using cn = New SqlConnection(ConnectionString.ConnString(False))
                Await cn.OpenAsync
                Using cmd = New SqlCommand(sb, cn)
                    Using dr = Await cmd.ExecuteReaderAsync
                        If dr IsNot Nothing Then
                            While Await dr.ReadAsync
                                Dim inv As New InventoryQuantityOnHand
                                With inv
                                    .InventoryId = DbHelpers.IntOrDefault(dr.Item("InventoryId"), 0)
                                    .ItemName = DbHelpers.StringOrDefault(dr.Item("ItemName"), "ENTER A NAME")
                                    .InventoryCategoryId = DbHelpers.IntOrDefault(dr.Item("InventoryCategoryId"), 0)
                                    ' An item whose category id has no match gets a Nothing name
                                    ' through the null-conditional operator; aisles are resolved
                                    ' the same way.
                                    .CategoryName =
                                        inventoryCategories.Where(Function(s) s.InventoryCategoryId = .InventoryCategoryId).
                                            FirstOrDefault?.InventoryCategory1
                                    .AisleId = DbHelpers.IntOrDefault(dr.Item("AisleId"), 0)
                                    .AisleName = inventoryAisles.Where(Function(a) a.AisleId = .AisleId).FirstOrDefault?.AisleName
                                    .QuantityRemaining = DbHelpers.DoubleOrDefault(dr.Item("SumOfQtyRemaining"), 0.00R)
                                    .QuantityRemainingValue = DbHelpers.DoubleOrDefault(dr.Item("QuantityRemainingValue"), 0.00R)
                                    .ReorderLevel = DbHelpers.DoubleOrDefault(dr.Item("ReorderLevel"), 0.00R)
                                    .MaximumQuantity = DbHelpers.DoubleOrDefault(dr.Item("MaximumQuantity"), 0.00R)
                                    .BackgroundColor = "White"
                                    ' Only a quantity strictly below the reorder level turns red;
                                    ' for example, remaining 3 with reorder 5 is Red, while 5 with
                                    ' 5 stays Black.
                                    .ForegroundColor = If(.QuantityRemaining < .ReorderLevel, "Red", "Black")
                                    ' A NULL LastCount is replaced by the time two days before the
                                    ' current moment.
                                    .LastCount = DbHelpers.DateOrDefault(dr.Item("LastCount"), Now.AddDays(-2))
                                    .CountTime = DbHelpers.IntOrDefault(dr.Item("CountTime"), 0)
                                    .ItemsPerPack = DbHelpers.IntOrDefault(dr.Item("ItemsPerPack"), 0)
                                    .PacksPerCase = DbHelpers.IntOrDefault(dr.Item("PacksPerCase"), 0)

                                End With
                                inventoryList.Add(inv)
                            End While
                        End If
                    End Using
                End Using
            End Using
            Return inventoryList

        Catch ex As Exception
            ' The partial list is discarded, and the caller receives Nothing.
            WriteErrorLog(ex, NameOf(GetInventoryQuantityOnHandList))
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Records are included by TimeDateStamp; an inventoryId of 0 or less means all items.
    ''' </summary>
    Public Shared Async Function GetInventoryReceivedLog(startDate As Date, endDate As Date, queryType As InventoryReceivedLogType,
                                                 Optional inventoryId As Integer = 0) _
        As Task(Of IEnumerable(Of InventoryReceivedLogInfo))
        Try
            ' The end is moved to 23:59:59 of its day so the inclusive BETWEEN covers the whole
            ' last day; an endDate at midnight would otherwise drop that day's later rows.
            Dim endDateString = New Date(endDate.Year, endDate.Month, endDate.Day, 23, 59, 59)
            Dim inventoryLog As New List(Of InventoryReceivedLogInfo)
            Dim sb As String = "Select * From InventoryReceived Where TimeDateStamp Between " _
                               & "@startDate And @endDate"
            Select Case queryType
                Case InventoryReceivedLogType.Purchases
                    ' Purchases are rows not marked ADJUST or OVERAGE; the explicit Is Null branch
                    ' is needed because a <> comparison against NULL is never true, so rows
                    ' without an invoice number would otherwise vanish.
                    sb &= " And ((InvoiceNumber <> 'ADJUST' And InvoiceNumber <> 'OVERAGE') Or (InvoiceNumber Is Null))"
                Case InventoryReceivedLogType.Adjustments
                    sb &= " And InvoiceNumber = 'ADJUST'"
                Case InventoryReceivedLogType.Overages
                    sb &= " And InvoiceNumber = 'OVERAGE'"
            End Select
            ' This condition must match the one that adds @inventoryId, so the parameter exists
            ' exactly when the placeholder does.
            If inventoryId > 0 Then sb &= " And InventoryItemId = @inventoryId"
            Using cn = New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd = New SqlCommand(sb, cn)
                    ' Both bounds are sent as text from MakeUSDateNoDateChar, so SQL Server
                    ' converts them for the comparison with TimeDateStamp.
                    cmd.Parameters.AddWithValue("@startDate", MakeUSDateNoDateChar(startDate).ToString)
                    cmd.Parameters.AddWithValue("@endDate", MakeUSDateNoDateChar(endDateString).ToString)
                    If inventoryId > 0 Then cmd.Parameters.AddWithValue("@inventoryId", inventoryId)
                    Using dr = Await cmd.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            Dim invRec As New InventoryReceivedLogInfo()

                            With invRec.InventoryReceived
                                .InventoryItemId = DbHelpers.IntOrDefault(dr.Item("InventoryItemId"), 0)
                                .InventoryReceivedId = DbHelpers.IntOrDefault(dr.Item("InventoryReceivedId"), 0)
                                .InvoiceNumber = DbHelpers.StringOrDefault(dr.Item("InvoiceNumber"), String.Empty)
                                .QtyReceived = DbHelpers.DoubleOrDefault(dr.Item("QtyReceived"), 0.00R)
                                .QtyRemaining = DbHelpers.DoubleOrDefault(dr.Item("QtyRemaining"), 0.00R)
                                .SupplierId = DbHelpers.IntOrDefault(dr.Item("SupplierId"), 0)
                                .TimeDateStamp = DbHelpers.DateOrDefault(dr.Item("TimeDateStamp"), Now)
                                .UnitCost = DbHelpers.DoubleOrDefault(dr.Item("UnitCost"), 0.00R)
                                .UserId = DbHelpers.IntOrDefault(dr.Item("UserId"), 0)
                                .UnitCost = DbHelpers.DoubleOrDefault(dr.Item("UnitCost"), 0.00R)
                                ' The total treats a missing quantity or cost as 0; for example,
                                ' 12 received at 1.50 gives 18.
                                .TotalCost = .QtyReceived.GetValueOrDefault * .UnitCost.GetValueOrDefault
                            End With
                            inventoryLog.Add(invRec)
                        End While
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            Return inventoryLog
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetInventoryReceivedLog))
            Return Nothing
        End Try

    End Function


End Class
End Namespace
