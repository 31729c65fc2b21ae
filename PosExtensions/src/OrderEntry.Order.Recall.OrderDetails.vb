' Reads and writes per-order data for a recalled order, using an Entity Framework context for
' queries and the mAdo helper for raw SQL. Each method opens its own context or runs its own
' statements, logs any exception and returns a fallback instead of throwing. Line details are
' fetched and then filled in by LoadOrderDetailMissingData before being returned. Discounts are
' saved by deleting the order's rows and then inserting the new set.
Imports System.Data.Entity

Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

  Public Shared Async Function GetOrderDetails(orderId As Integer, itemNameLength As Integer, Optional includeVoidedItems As Boolean = False, Optional ByVal appThemeDark As String = "") As Task(Of IEnumerable(Of TicketDetail))
    Try
      Using db As New AppDBContext()
        ' Items with status RemoveItem are filtered out unless includeVoidedItems is True.
        Dim tickets = If(includeVoidedItems,
                            Await db.TicketDetails.Where(Function(x) x.TicketId.Value = orderId).ToListAsync(),
                            Await db.TicketDetails.Where(Function(x) x.TicketId.Value = orderId AndAlso x.ItemStatusID.Value <> eItemStatusID.RemoveItem).ToListAsync())
        ' Each detail is updated in place, so the returned list holds the filled-in objects.
        For Each orderDetail In tickets
          'MOVED TO THE ORDER-DETAIL METHOD
          OrderEntry.LoadOrderDetailMissingData(orderDetail, itemNameLength, appThemeDark)

        Next
        Return tickets
      End Using
    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      ' Callers get Nothing rather than an empty list on failure and must check for it.
      Return Nothing
    End Try
  End Function

  Public Shared Async Function GetOrderPosStationId(orderId As Integer) As Task(Of Integer)
    Try
      Using db As New AppDBContext()
        Return Await db.Tickets.Where(Function(x) x.TicketId = orderId).Select(Function(x) x.TerminalId).FirstOrDefaultAsync()
      End Using

    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      ' 1 is returned only when an exception occurs.
      Return 1 'logically default to 1.
    End Try
  End Function

  Public Shared Async Function SaveDiscountsEntityFramework(orderId As Integer, discounts As IEnumerable(Of DiscountsLog), Optional storeId As String = "") As Task
    Try
      ' Deleting first makes the save replace the order's discounts rather than append to them.
      Dim sql = "Delete From DiscountsLog Where TicketId=" + orderId.ToString
      Await mAdo.SqlExecuteAsync(sql)
      For Each discount In discounts
        ' In call-center mode the StoreId column is also written, with single quotes in storeId
        ' doubled.
        If SettingsHelpers.StartupParameters.IsCallCenter() = False Then
          sql = "Insert Into DiscountsLog (DiscountId,TicketId,TotalItems,TotalAmount,TaxRateId, UserId) "
          ' Str always uses a period as the decimal separator and adds a leading space for
          ' positive values, so 12.5 becomes " 12.5".
          sql += "Values (" & discount.DiscountId.ToString & ", " & orderId.ToString & ", " & discount.TotalItems.ToString _
              & ", " & Microsoft.VisualBasic.Conversion.Str(discount.TotalAmount) & ", " & discount.TaxRateId.ToString & ", " & discount.UserId & ")"
        Else
          sql = "Insert Into DiscountsLog (DiscountId,TicketId,TotalItems,TotalAmount,TaxRateId, UserId, StoreId) "
          sql += "Values (" & discount.DiscountId.ToString & ", " & orderId.ToString & ", " & discount.TotalItems.ToString _
              & ", " & Microsoft.VisualBasic.Conversion.Str(discount.TotalAmount) & ", " & discount.TaxRateId.ToString & ", " & discount.UserId & ", '" & Replace(storeId, "'", "''") & "')"
        End If

        Await mAdo.SqlExecuteAsync(sql)
      Next
    Catch ex As Exception
      ' The exception is logged and swallowed, so the returned task still completes normally.
      ErrorLog.WriteErrorLog(ex)
    End Try

  End Function

  Public Shared Async Function GetOrderTimeDateStamp(orderId As Integer) As Task(Of Date)
    Try
      Using db As New AppDBContext()
        Return Await db.Tickets.Where(Function(x) x.TicketId = orderId).Select(Function(x) x.TimeDateStamp).FirstOrDefaultAsync()
      End Using
    Catch ex As Exception
      Call ErrorLog.WriteErrorLog(ex)
      ' For a Date return type, Nothing becomes Date.MinValue.
      Return Nothing
    End Try
  End Function

End Class
