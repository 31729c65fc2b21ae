' Shared async helpers for inventory data. They clear the remaining received quantity for an item,
' check whether a ticket detail has usage recorded, build a per-item count report, and return an
' order's paid items to stock. The count report calls other total helpers for each item row while
' its own reader is still open. Every method catches exceptions, writes them to ErrorLog and
' returns False or Nothing instead of throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Drawing
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers
#Region "Reports"

#Region "Count Report Methods"

#End Region

#End Region

#Region "Place Holders"
    ''' <summary>
    ''' Sets QtyRemaining to zero on every InventoryReceived row for the item. True only means the
    ''' update ran without throwing, whatever number of rows it touched; any exception is logged and
    ''' gives False.
    ''' </summary>
    Public Shared Async Function InventoryReceivedClearQuantityRemaining(inventoryItemId As Integer) As Task(Of Boolean)
        Try
            'Return True if this inventory was adjusted
            Await mAdo.SqlExecuteAsync("Update InventoryReceived Set QtyRemaining = 0 Where InventoryItemId = " & inventoryItemId)

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports whether any InventoryUsage row references the ticket detail. Only the existence of
    ''' rows is checked; no column values are read.
    ''' </summary>
    Public Shared Async Function InventoryUsageTicketDetailsMatch(ticketDetailsId As Integer) As Task(Of Boolean)
        Try
            Dim Query = "Select InventoryUsageId From InventoryUsage Where TicketDetailsId = " & ticketDetailsId
            Using cnT = New SqlConnection(ConnectionString.ConnString(False))
                cnT.Open()
                Using cmdT = New SqlCommand(Query, cnT)
                    Using daT = Await cmdT.ExecuteReaderAsync()

                        ' HasRows is captured while the reader is still open, because the reader,
                        ' command and connection are closed before the value is returned.
                        Dim HasRows = daT.HasRows
                        cmdT.Dispose()
                        daT.Close()
                        cnT.Close()
                        cnT.Dispose()

                        Return HasRows
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure looks the same to callers as "no usage found".
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Produces one report row per inventory item joined to its unit, ordered by item name. The
    ''' initial, purchase and usage totals are scoped to queryDate and businessDayStartTime. The
    ''' final figure is the item's current remaining total with no date applied. Each figure is
    ''' formatted to two decimals with the unit abbreviation appended; for example 12.5 with unit
    ''' "lb" becomes "12.50 lb".
    ''' </summary>
    Public Shared Async Function InventoryCountReportDataT(queryDate As Date, businessDayStartTime As Date,
                                                           Optional activeItemsOnly As Boolean = False) As Task(Of IEnumerable(Of InventoryCountReportData))
        Try
            Dim data = New List(Of InventoryCountReportData)

            Dim query = "Select Inventory.InventoryId, Inventory.ItemName, InventoryUnits.InventoryUnitAbbreviation From Inventory "
            query &= "Inner Join InventoryUnits On Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId Order By ItemName"

            Using cnT = New SqlConnection(ConnectionString.ConnString(False))
                cnT.Open()
                Using cmdT = New SqlCommand(query, cnT)
                    Using daT = Await cmdT.ExecuteReaderAsync()

                        While Await daT.ReadAsync()
                            ' DbHelpers.StringOrDefault is given "-" as the fallback for the name
                            ' and the unit.
                            Dim itemName As String = DbHelpers.StringOrDefault(daT("ItemName"), "-")
                            Dim inventoryUnitAbbreviation As String = DbHelpers.StringOrDefault(daT("InventoryUnitAbbreviation"), "-")

                            Dim initialTotal As String = FormatNumber(Await InventoryInitialTotal(daT("InventoryId"), queryDate, businessDayStartTime), 2)
                            Dim purchasesTotal As String = FormatNumber(Await InventoryReceivedTotal(daT("InventoryId"), queryDate, businessDayStartTime), 2)
                            Dim adjustmentsTotal As String = FormatNumber(Await InventoryUsageTotal(daT("InventoryId"), queryDate, businessDayStartTime), 2)
                            ' InventoryRemainingTotal is not passed the query date, so this column
                            ' reflects stock at the time the report runs.
                            Dim finalTotal As String = FormatNumber(Await InventoryRemainingTotal(daT("InventoryId")), 2)

                            Dim returnData = New InventoryCountReportData() With {
                                    .ItemName = itemName,
                                    .InventoryUnit = inventoryUnitAbbreviation,
                                    .InitialQuantity = initialTotal & " " & .InventoryUnit,
                                    .Purchases = purchasesTotal & " " & .InventoryUnit,
                                    .Adjustments = adjustmentsTotal & " " & .InventoryUnit,
                                    .FinalInventory = finalTotal & " " & .InventoryUnit}

                            'Does the user only want active inventory items?
                            If activeItemsOnly Then
                                'Only show an inventory item on a count report if there is a
                                ' purchase or adjustment
                                If (purchasesTotal > 0) Or (adjustmentsTotal > 0) Then data.Add(returnData)
                            Else
                                data.Add(returnData)
                            End If
                        End While
                        cmdT.Dispose()
                        daT.Close()
                    End Using
                End Using
            End Using

            Return data
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returns Nothing rather than an empty list on failure, so callers must check for it
            ' before enumerating.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function ReturnAllItemsToInventory(orderId As Integer) As Task(Of Boolean)
        Try
            'Get all paid items
            Using db = New AppDBContext
                ' Selects the order's ticket details whose ItemStatusID is 1, which the comment
                ' above treats as paid.
                Dim paidItems = Await db.TicketDetails.Where(Function(x) x.TicketId.Value = orderId And
                                                                     x.ItemStatusID.Value = 1).ToListAsync
                'Return items to inventory
                ' and clear usage
                For Each ticketDetail In paidItems
                    ' Items are returned one at a time with False as the second argument. If one
                    ' call throws, the later items are skipped and the method returns False.
                    Await ReturnItemsToInventory(ticketDetail.TicketDetailsId, False, orderId)
                Next
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
