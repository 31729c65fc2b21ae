' Reads and writes inventory history through Entity Framework and raw SQL. Each method opens and
' disposes its own context or connection, so no state is shared between calls and they can run in
' any order. The date-range readers filter on their timestamp, and the save method inserts or
' updates one audit entry. The usage query sums quantity and cost per inventory item. Every method
' logs exceptions and returns Nothing, or 0 for the save, instead of rethrowing.
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.BusinessDayModule
Imports PosExtensions.Utilities
Imports PosExtensions.Common

Namespace InventoryModule
Partial Public Class InventoryHelpers 

  ''' <summary>
  ''' Both date bounds are inclusive, so a row stamped exactly at endDate is returned.
  ''' </summary>
  Public Shared Async Function GetInventoryDailyTotals(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of InventoryDailyTotal))
    Try
      Using context As AppDBContext = New AppDBContext
        Dim totals = Await context.InventoryDailyTotals.Where(Function(x) x.TimeDateStamp >= startDate And x.TimeDateStamp <= endDate).ToListAsync()
        Return totals
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, NameOf(GetInventoryDailyTotals))
      Return Nothing
    End Try
  End Function

  Public Shared Async Function GetInventoryAuditLog(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of InventoryAuditLogInfo))
    Try
      Using context As AppDBContext = New AppDBContext
        ' Sorting by Id descending puts the most recently inserted entries first, assuming Ids
        ' grow with each insert.
        Dim logInfo = Await context.InventoryAuditLog.Where(Function(x) x.TimeStamp >= startDate And x.TimeStamp <= endDate).OrderByDescending(Function(x) x.Id).ToListAsync()
        Return logInfo
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, NameOf(GetInventoryAuditLog))
      Return Nothing
    End Try
  End Function

  Public Shared Async Function SaveInventoryAuditLogInfo(inventoryAuditLogInfo As InventoryAuditLogInfo) As Task(Of Integer)
    Try
      Using context As AppDBContext = New AppDBContext
        ' An Id of 0 marks an entry never saved, so it is added as new; any other Id is treated as
        ' an existing row.
        If inventoryAuditLogInfo.Id = 0 Then
          context.InventoryAuditLog.Add(inventoryAuditLogInfo)
        Else
          ' Marking the entity Modified makes EF write every property back, so unset fields on the
          ' passed object overwrite stored values.
          context.Entry(inventoryAuditLogInfo).State = EntityState.Modified
        End If
        Await context.SaveChangesAsync()
        ' After an insert this returns whatever key EF holds for the entry after saving; 0 is also
        ' the failure value.
        Return inventoryAuditLogInfo.Id
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, NameOf(SaveInventoryAuditLogInfo))
      Return 0
    End Try
  End Function

  Public Shared Async Function InventoryUsageCurrentBusinessDay(days As Integer) As Task(Of IEnumerable(Of InventoryUsageChartData))
    Try
      Dim totals As List(Of InventoryUsageChartData) = New List(Of InventoryUsageChartData)
      Dim filter = "Select Sum(QtyUsed) As SumOfQtyUsed, Sum(Cost) As SumOfCost, InventoryItemId From InventoryUsage Where {QueryParams} Group By InventoryItemId Order By Sum(Cost) Desc"
      Dim params As String = String.Empty
      Dim fromDate As String = String.Empty
      ' A days value of 0 means the current business day, taken as all unarchived rows; any other
      ' value, such as 7, keeps rows stamped from seven days before now onward.
      If days = 0 Then
        params = "Archived = 0"
        filter = Replace(filter, "{QueryParams}", params)
      Else
        fromDate = MiscUtilities.MakeUSDateNoDateChar(DateAdd(DateInterval.Day, 0 - days, Now)).ToString()
        params = "TimeStamp >= @FromDate"
        filter = Replace(filter, "{QueryParams}", params)
      End If
      Using conn = New SqlConnection(ConnectionString.ConnString(False))
        Await conn.OpenAsync()
        Using sqlCommand = New SqlCommand(filter, conn)
          ' @FromDate only appears in the SQL when days is non-zero, so the parameter is added
          ' only then.
          If days <> 0 Then
            sqlCommand.Parameters.AddWithValue("@FromDate", fromDate)
          End If
          Using dr As SqlDataReader = Await sqlCommand.ExecuteReaderAsync()
            Do While Await dr.ReadAsync()
              totals.Add(New InventoryUsageChartData With {
                .InventoryItemId = DbHelpers.IntOrDefault(dr("InventoryItemId"), 0),
                .QuantityUsed = DbHelpers.DoubleOrDefault(dr("SumOfQtyUsed"), 0),
                .Cost = DbHelpers.DoubleOrDefault(dr("SumOfCost"), 0)
              })
            Loop
            ' If no rows match, this returns an empty list, while a failure returns Nothing.
            Return totals
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, NameOf(InventoryUsageCurrentBusinessDay))
      Return Nothing
    End Try
  End Function
End Class

End Namespace
