' Gathers inventory usage history and per-item count report rows from SQL Server.
' GetInventoryUsageLog runs two queries in turn on one connection: usage tied to ticket lines,
' joined to ticket details, then usage with no ticket line, which is labelled as a shrinkage
' adjustment and placed at the front of the list. InventoryCountReportData reads each inventory
' item with its unit and, per row, awaits four total helpers, formatting each result with the
' unit. Both methods write any exception to ErrorLog and return Nothing instead of throwing.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports LormeTia
Imports PosExtensions.Common
Namespace InventoryModule
Partial Public Class InventoryHelpers
    ''' <summary>
    ''' An inventoryId of zero or less means no item filter, so usage for every item in the range is
    ''' returned.
    ''' </summary>
    Public Shared Async Function GetInventoryUsageLog(start As Date, finish As Date, Optional inventoryId As Integer = 0) As Task(Of IEnumerable(Of InventoryUsageLogInfo))
        Try
            Dim inventoryUsageLog As New List(Of InventoryUsageLogInfo)
            Dim sql As String
            ' The end is pushed to 23:59:59 of the finish day so the inclusive Between covers that
            ' whole day; a finish of 14:30 becomes 23:59:59 the same day, while start keeps
            ' whatever time it carries.
            Dim dEnd As New Date(finish.Year, finish.Month, finish.Day, 23, 59, 59)
            sql = "Select TicketDetails.ItemName, TicketDetails.ItemTypeId, TicketDetails.TicketDetailsID, InventoryUsage.TimeStamp, "
            sql &= "TicketDetails.ItemId, InventoryUsage.InventoryUsageId, InventoryUsage.QtyUsed, InventoryUsage.Cost, TicketDetails.TicketId, "
            sql &= "TicketDetails.Price, TicketDetails.Quantity, InventoryUnits.InventoryUnitAbbreviation, InventoryUsage.InventoryItemId, InventoryUsage.UserId "
            sql &= "From (InventoryUnits INNER JOIN "
            sql &= "Inventory ON InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId) INNER JOIN "
            sql &= "(InventoryUsage INNER JOIN "
            sql &= "TicketDetails ON InventoryUsage.TicketDetailsId = TicketDetails.TicketDetailsId) ON Inventory.InventoryId = InventoryUsage.InventoryItemId "
            ' Rows with zero quantity used are dropped here; the second query below has no such
            ' filter.
            sql &= "Where InventoryUsage.QtyUsed <> 0 " _
            & "And InventoryUsage.TimeStamp Between @StartDate And @EndDate"
            ' The same inventoryId > 0 test guards the parameter below, so the SQL text and its
            ' parameters always match.
            If inventoryId > 0 Then
                sql &= " And InventoryUsage.InventoryItemId = @InventoryId"
            End If

            Using cn As New SqlConnection(ConnString(False))
                cn.Open()
                Dim cm As New SqlCommand(sql, cn)
                cm.Parameters.AddWithValue("@StartDate", start)
                cm.Parameters.AddWithValue("@EndDate", dEnd)
                If inventoryId > 0 Then
                    cm.Parameters.AddWithValue("@InventoryId", inventoryId)
                End If
                Dim dr As SqlDataReader = Await cm.ExecuteReaderAsync
                While Await dr.ReadAsync
                    Dim item As New InventoryUsageLogInfo
                    With item.InventoryUsage
                        .InventoryUsageID = IntOrDefault(dr("InventoryUsageID"), 0)
                        .InventoryItemId = IntOrDefault(dr("InventoryItemId"), 0)
                        .OrderId = IntOrDefault(dr("TicketId"), 0)
                        .TicketDetailsID = IntOrDefault(dr("TicketDetailsID"), 0)
                        .MenuItemNameText = StringOrDefault(dr("ItemName"))
                        .ItemTypeId = IntOrDefault(dr("ItemTypeId"), 0)
                        .QtyUsed = DoubleOrDefault(dr("QtyUsed"))
                        .Cost = DoubleOrDefault(dr("Cost"))
                        .UserId = IntOrDefault(dr("UserId"), 0)
                        ' A null timestamp falls back to the current time rather than failing.
                        .TimeDateStamp = DateOrDefault(dr("TimeStamp"), Now)
                        .ItemPrice = DoubleOrDefault(dr("Price"))
                        ' InventoryItemQty and QtyUsed are both read from the QtyUsed column.
                        .InventoryItemQty = DoubleOrDefault(dr("QtyUsed"))
                        .MenuItemQty = DoubleOrDefault(dr("Quantity"))
                    End With

                    inventoryUsageLog.Add(item)
                End While
                ' The reader must be closed before the second command runs on this same
                ' connection, since a SqlConnection allows only one open reader by default.
                dr.Close()

                sql = "Select InventoryUsage.InventoryUsageId, InventoryUsage.QtyUsed, InventoryUsage.Cost, InventoryUsage.TimeStamp, InventoryUnits.InventoryUnitAbbreviation, InventoryUsage.InventoryItemId, InventoryUsage.UserID, InventoryUsage.TicketDetailsId "
                ' The nested join form links InventoryUsage to the already joined Inventory and
                ' InventoryUnits pair.
                sql &= "From InventoryUsage INNER JOIN InventoryUnits INNER JOIN Inventory ON InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId ON InventoryUsage.InventoryItemId = Inventory.InventoryId "
                ' A TicketDetailsId of 0 marks usage recorded without a ticket line.
                sql &= "Where (InventoryUsage.TicketDetailsId = 0) And "
                sql &= "InventoryUsage.TimeStamp Between @StartDate And @EndDate"
                If inventoryId > 0 Then
                    sql &= " And InventoryUsage.InventoryItemId = @InventoryId"
                End If
                cm = New SqlCommand(sql, cn)
                cm.Parameters.AddWithValue("@StartDate", start)
                cm.Parameters.AddWithValue("@EndDate", dEnd)
                If inventoryId > 0 Then
                    cm.Parameters.AddWithValue("@InventoryId", inventoryId)
                End If
                dr = Await cm.ExecuteReaderAsync
                While Await dr.ReadAsync
                    Dim item As New InventoryUsageLogInfo
                    With item.InventoryUsage
                        .InventoryUsageID = IntOrDefault(dr("InventoryUsageID"), 0)
                        .InventoryItemId = IntOrDefault(dr("InventoryItemId"), 0)
                        ' No ticket data exists for these rows, so ticket fields, item type and
                        ' price are set to zero.
                        .OrderId = 0
                        .TicketDetailsID = 0
                        .MenuItemNameText = "ADJUST - SHRINKAGE"
                        .ItemTypeId = 0
                        .QtyUsed = DoubleOrDefault(dr("QtyUsed"))
                        .Cost = DoubleOrDefault(dr("Cost"))
                        .UserId = IntOrDefault(dr("UserId"), 0)
                        .TimeDateStamp = DateOrDefault(dr("TimeStamp"), Now)
                        .ItemPrice = 0
                        .InventoryItemQty = DoubleOrDefault(dr("QtyUsed"))
                        .MenuItemQty = 0
                    End With
                    ' Insert at index 0 puts these rows ahead of the ticket rows in reverse read
                    ' order: reading A then B yields B, A, then the ticket rows.
                    inventoryUsageLog.Insert(0, item)
                End While
                cm.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
                ' Returning inside the Using block still disposes the connection.
                Return inventoryUsageLog
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing, not an empty list, signals failure, so callers must test for it.
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Produces one row per inventory item, ordered by item name, with every quantity already
    ''' formatted as text.
    ''' </summary>
    Public Shared Async Function InventoryCountReportData(queryDate As Date, businessDayStartTime As Date) As Task(Of IEnumerable(Of InventoryCountReportData))
        Try
            Dim rd As New List(Of InventoryCountReportData)
            Dim sql As String
            sql = "Select Inventory.InventoryId, Inventory.ItemName, InventoryUnits.InventoryUnitAbbreviation From Inventory "
            sql &= "Inner Join InventoryUnits On Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId Order By ItemName"
            Using cn As New SqlConnection(ConnString(False))
                cn.Open()
                Using cm As New SqlCommand(sql, cn)
                    Using dr As SqlDataReader = Await cm.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            With rd
                                Dim data As New InventoryCountReportData
                                ' Null name or unit becomes "-", and that "-" is then appended to
                                ' every quantity for the row.
                                data.ItemName = StringOrDefault(dr("ItemName"), "-")
                                data.InventoryUnit = StringOrDefault(dr("InventoryUnitAbbreviation"), "-")
                                ' Each helper gets the raw InventoryId value from the reader and
                                ' is awaited one after another while this reader stays open; a
                                ' total of 12.5 with unit "lb" becomes "12.50 lb".
                                data.InitialQuantity = FormatNumber(Await InventoryInitialTotal(dr("InventoryId"), queryDate, businessDayStartTime), 2) & " " & data.InventoryUnit
                                data.Purchases = FormatNumber(Await InventoryReceivedTotal(dr("InventoryId"), queryDate, businessDayStartTime), 2) & " " & data.InventoryUnit
                                ' The Adjustments column is filled from the usage total for the
                                ' query date.
                                data.Adjustments = FormatNumber(Await InventoryUsageTotal(dr("InventoryId"), queryDate, businessDayStartTime), 2) & " " & data.InventoryUnit
                                ' Only the item id is passed here, so the final figure does not
                                ' depend on queryDate or businessDayStartTime.
                                data.FinalInventory = FormatNumber(Await InventoryRemainingTotal(dr("InventoryId")), 2) & " " & data.InventoryUnit
                                .Add(data)
                            End With
                        End While
                        cm.Dispose()
                        dr.Close()
                    End Using
                End Using
            End Using

            Return rd
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any error the partly built list is discarded and Nothing is returned.
            Return Nothing
        End Try
    End Function

End Class
End Namespace
