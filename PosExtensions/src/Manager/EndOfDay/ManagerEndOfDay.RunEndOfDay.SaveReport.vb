' Persists an end-of-day run: it reads the newest business-day log id, stores the text report on
' an existing log row, and records each inventory item's remaining quantity as a daily total under
' an end-of-day id. Every method catches its own exceptions and writes them to the error log
' rather than throwing. The two functions that return a value return 0 on failure.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Manager.EndOfDay
   Partial Public Class ManagerEndOfDay

      ''' <summary>
      ''' Returns the highest LogId. Returning inside the loop reads only the first row. The result
      ''' is 0 when the table is empty or the query fails.
      ''' </summary>
      Private Shared Async Function LastEndOfDayLogId() As Task(Of Integer)

         Try
            Const sql = "Select Top 1 LogId From BusinessDayLog Order By LogId Desc"
            Using cn As New SqlConnection(ConnectionString.ConnString())
               Await cn.OpenAsync()
               Using cmd As New SqlCommand(sql, cn)
                  Using reader = Await cmd.ExecuteReaderAsync()
                     If reader IsNot Nothing Then
                        While Await reader.ReadAsync
                           Return IntOrDefault(reader("LogId"))
                        End While
                     End If
                  End Using
               End Using
            End Using
         Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
         End Try
         Return 0
      End Function

      Public Shared Async Function SaveEndOfDayReport(ByVal endOfDay As EndOfDayInfo) As Task(Of Integer)

         Try
            Using db As New AppDBContext
               ' If no row has this id, the lookup gives Nothing and the next line throws. The
               ' catch then logs the error and the method returns 0.
               Dim businessDayLog = Await db.BusinessDayLog.FirstOrDefaultAsync(Function(x) x.LogId = endOfDay.EndOfDayID)
               businessDayLog.TextReport = endOfDay.EndOfDayReport
               Await db.SaveChangesAsync()

               Return businessDayLog.LogId
            End Using

         Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
         End Try
         Return 0
      End Function

      Private Shared Async Function EndOfDayInventoryTotals(endOfDayId As Integer) As Task

         Try

            ' Sums QtyRemaining over all received batches per item. The inner join leaves out
            ' items that have no received rows.
            Dim sql = "Select Inventory.InventoryId As InventoryItemId, SUM(InventoryReceived.QtyRemaining) AS SumOfQtyRemaining From Inventory "
            sql &= "INNER JOIN InventoryReceived ON Inventory.InventoryId = InventoryReceived.InventoryItemId GROUP BY Inventory.InventoryId"

            Using cn As New SqlConnection(ConnectionString.ConnString())
               cn.Open()
               Using cmd As New SqlCommand(sql, cn)
                  Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync
                     While Await reader.ReadAsync
                        Dim inventoryItemId = IntOrDefault(reader("InventoryItemId"))
                        Dim sumOfQtyRemaining = DoubleOrDefault(reader("SumOfQtyRemaining"))
                        sql = "Insert Into InventoryDailyTotals (InventoryItemId, Total, EndOfDayId, TimeDateStamp, IsSynced, RowGuid) Values ("
                        ' Str always uses a period as the decimal separator and puts a leading
                        ' space before non-negative values, so 12.5 becomes " 12.5".
                        sql &= inventoryItemId & ", " & Str(sumOfQtyRemaining) & ", " & endOfDayId & ", GetDate(), 0, NewId())"
                        ' Each grouped row is inserted by a separate execution while this reader
                        ' stays open.
                        Await mAdo.SqlExecuteAsync(sql)
                     End While
                     cmd.Dispose()
                     reader.Close()
                     cn.Close()
                     cn.Dispose()
                  End Using
               End Using
            End Using
         Catch ex As Exception
            ' An error ends the loop, and totals already inserted remain.
            ErrorLog.WriteErrorLog(ex)
         End Try
      End Function

   End Class
End Namespace
