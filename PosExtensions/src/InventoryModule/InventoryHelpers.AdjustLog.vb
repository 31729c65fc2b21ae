' Saves and reads inventory records: aisles, adjustment-log entries and item-name checks go
' through the AppDBContext entity context, while per-item daily usage is totalled by a raw SQL
' query over a SqlConnection. Each method opens and disposes its own connection or context, so
' calls share no state and need no particular order. Every method catches its own exceptions,
' writes them to ErrorLog and returns the type's default value instead of throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers


    ''' <summary>
    ''' Updates the Inventory aisle info
    ''' </summary>
    ''' <param name="inventoryAisle"></param>
    ''' <returns></returns>
    Public Shared Async Function UpdateInventoryAisle(inventoryAisle As InventoryAisle) As Task(Of Integer)
        Try
            Using pCon = New AppDBContext()
                ' An AisleId of 0 marks a new aisle to insert; any other value attaches the passed
                ' object and marks every column as modified, so the whole row is overwritten.
                If inventoryAisle.AisleId = 0 Then
                    pCon.InventoryAisles.Add(inventoryAisle)
                Else
                    pCon.Entry(inventoryAisle).State = EntityState.Modified
                End If
                Await pCon.SaveChangesAsync()
                ' Read after SaveChangesAsync so that an insert returns the key written back to
                ' the entity, not the 0 it came in with.
                Return inventoryAisle.AisleId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing in a Task(Of Integer) becomes 0, so a failed save returns the same value as
            ' an unsaved new aisle.
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' checks if a given item name exists
    ''' </summary>
    ''' <param name="itemName"></param>
    Public Shared Async Function InventoryItemNameExists(itemName As String) As Task(Of Boolean)
        Try
            Using pCon = New AppDBContext()
                Return Await pCon.InventoryItems.AnyAsync(Function(x) x.ItemName = itemName)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing here becomes False, so a database error reads the same as the name not
            ' existing.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Gets the inventory usage for a given InventoryItem for the given query date
    ''' </summary>
    ''' <returns></returns>
    Private Shared Async Function InventoryUsageTotal(itemId As Integer, queryDate As Date, businessDayStartTime As Date) As Task(Of Double)
        Try
            Dim queryTotal As Double = 0.0
            ' The date is shifted by the shared helper to the start of the business day, so the
            ' one-day window below follows business hours rather than midnight.
            queryDate = DateTimeHelpers.CalculateStartTimeLocal(queryDate, businessDayStartTime)
            Dim queryStr As String = "Select Sum(InventoryUsage.QtyUsed) AS SumOfQtyUsed, TicketDetails.TimeDateStamp "
            queryStr += "From InventoryUsage Inner Join "
            queryStr += "TicketDetails On InventoryUsage.TicketDetailsId = TicketDetails.TicketDetailsId "
            ' Grouping by TimeDateStamp gives one row per distinct timestamp, so the loop below
            ' must add up the per-row sums to get the day's total.
            queryStr += "Group By TicketDetails.TimeDateStamp, InventoryUsage.InventoryItemId "
            queryStr += "Having (InventoryUsage.InventoryItemId = @itemId) And "
            ' BETWEEN includes both ends, so a start of 06:00 takes in usage stamped exactly 06:00
            ' the next day.
            queryStr += "TimeDateStamp Between " & MiscUtilities.MakeUSDate(queryDate) & " And " & MiscUtilities.MakeUSDate(queryDate.AddDays(1))
            Using pCon As New SqlConnection(ConnectionString.ConnString(False))
                pCon.Open()

                Using pCmd As New SqlCommand(queryStr, pCon)
                    pCmd.Parameters.AddWithValue("@itemId", itemId)
                    Using pRd As SqlDataReader = Await pCmd.ExecuteReaderAsync()
                        Do While Await pRd.ReadAsync()
                            ' A NULL sum counts as 0, and no matching rows leaves the total at 0.
                            queryTotal += DbHelpers.DoubleOrDefault(pRd.Item("SumOfQtyUsed"), 0)
                        Loop
                        pCmd.Dispose()
                        pRd.Close()
                    End Using
                End Using
            End Using

            Return queryTotal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' saves inventory adjustment info
    ''' </summary>
    ''' <param name="inventoryAdjustLogInfo"></param>
    ''' <returns></returns>
    Public Shared Async Function SaveInventoryAdjustLogInfo(inventoryAdjustLogInfo As InventoryAdjustLogInfo) As Task(Of Integer)
        Try
            Using pCon = New AppDBContext()
                ' Same rule as for aisles: an Id of 0 inserts, and any other Id overwrites the
                ' existing log row.
                If inventoryAdjustLogInfo.Id = 0 Then
                    pCon.InventoryAdjustLog.Add(inventoryAdjustLogInfo)
                Else
                    pCon.Entry(inventoryAdjustLogInfo).State = EntityState.Modified
                End If
                Await pCon.SaveChangesAsync()
                Return inventoryAdjustLogInfo.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' gets the inventory adjustment log between given start and end dates
    ''' </summary>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <returns></returns>
    Public Shared Async Function GetInventoryAdjustLog(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of InventoryAdjustLogInfo))
        Try
            Using pCon = New AppDBContext()
                ' Both bounds are inclusive, and ToListAsync runs the query before the Using block
                ' disposes the context that the results depend on.
                Dim retLst = Await pCon.InventoryAdjustLog.Where(Function(x) x.TimeStamp >= startDate And x.TimeStamp <= endDate).ToListAsync()
                Return retLst
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the other methods, a failure here returns a null list, so callers must check
            ' for Nothing rather than an empty sequence.
            Return Nothing
        End Try
    End Function
End Class
End Namespace
