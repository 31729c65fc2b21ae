' Splits one ticket by item into up to five tickets and returns their ids. The ticket's detail
' rows are deleted first. Then each of the five order groups in the DTO that has detail lines is
' saved through SaveOrder, and its details are read back by the new ticket id. The inventory usage
' ticket ids and added quantities are then updated for that ticket. If the current group is empty,
' the original ticket is marked void and split instead of being saved again.
Imports SettingsHelpers
Imports LormeTia

Partial Public Class OrderEntry

    Public Async Shared Function SplitByItem(dto As SplitByItemDTO) As Task(Of IEnumerable(Of Integer))

        Try
            Dim orderDetails As IEnumerable(Of TicketDetail)
            Dim newTicketIds As New List(Of Integer)
            Dim originalTicketId As Integer = 0
            ' Deletes the ticket's old detail rows before any group is saved, so saving the
            ' current order again writes only the lines it still holds.
            Await mAdo.SqlExecuteAsync("Delete From TicketDetails Where TicketId = " & dto.CurrentOrderInfo.Order.TicketId)

            ' Set on the in-memory order before SaveOrder reads it. In the empty branch, the split
            ' user is written by the SQL update instead.
            dto.CurrentOrderInfo.Order.SplitUserId = dto.UserId

            If dto.CurrentOrderInfo.OrderDetails.Count > 0 Then

                ' The result of ResetGuids replaces the details before saving, and groups 2 to 5
                ' repeat this step.
                dto.CurrentOrderInfo.OrderDetails = ResetGuids(dto.CurrentOrderInfo.OrderDetails)

                originalTicketId = Await SaveOrder(dto.CurrentOrderInfo)
                ' Reads the stored details back with the same arguments used for every group, so
                ' UpdateInventoryUsageTicketIds can pair them with the in-memory details.
                orderDetails = Await GetOrderDetails(originalTicketId, 25, False, "")
                Await UpdateInventoryUsageTicketIds(dto.CurrentOrderInfo.OrderDetails, orderDetails.ToList)
                Await UpdateInventoryAddedQty(originalTicketId)
                ' The current order's id comes first in the result. originalTicketId is reused for
                ' each later group.
                newTicketIds.Add(originalTicketId)
                
            Else
                ' With no lines left, the ticket is not saved and its id is not added, so the
                ' result holds only ids from groups 2 to 5.
                Await mAdo.SqlExecuteAsync("Update Tickets Set Void = 1, Split = 1, SplitUserId= " & dto.UserId & ", VoidReasonId = " & dto.SplitVoidReasonId & " Where TicketId = " & dto.CurrentOrderInfo.Order.TicketId)
            End If


            ' An empty group adds no id. If only groups 1 and 3 have lines, two ids are returned
            ' in that order.
            If dto.SplitByItem2OrderInfo.OrderDetails.Count > 0 Then

                dto.SplitByItem2OrderInfo.OrderDetails = ResetGuids(dto.SplitByItem2OrderInfo.OrderDetails)

                originalTicketId = Await SaveOrder(dto.SplitByItem2OrderInfo)
                orderDetails = Await GetOrderDetails(originalTicketId, 25, False, "")
                Await UpdateInventoryUsageTicketIds(dto.SplitByItem2OrderInfo.OrderDetails, orderDetails.ToList)
                Await UpdateInventoryAddedQty(originalTicketId)
                newTicketIds.Add(originalTicketId)
                
            End If

            If dto.SplitByItem3OrderInfo.OrderDetails.Count > 0 Then

                dto.SplitByItem3OrderInfo.OrderDetails = ResetGuids(dto.SplitByItem3OrderInfo.OrderDetails)

                originalTicketId = Await SaveOrder(dto.SplitByItem3OrderInfo)
                orderDetails = Await GetOrderDetails(originalTicketId, 25, False, "")
                Await UpdateInventoryUsageTicketIds(dto.SplitByItem3OrderInfo.OrderDetails, orderDetails.ToList)
                Await UpdateInventoryAddedQty(originalTicketId)
                newTicketIds.Add(originalTicketId)
                
            End If

            If dto.SplitByItem4OrderInfo.OrderDetails.Count > 0 Then

                dto.SplitByItem4OrderInfo.OrderDetails = ResetGuids(dto.SplitByItem4OrderInfo.OrderDetails)

                originalTicketId = Await SaveOrder(dto.SplitByItem4OrderInfo)
                orderDetails = Await GetOrderDetails(originalTicketId, 25, False, "")
                Await UpdateInventoryUsageTicketIds(dto.SplitByItem4OrderInfo.OrderDetails, orderDetails.ToList)
                Await UpdateInventoryAddedQty(originalTicketId)
                newTicketIds.Add(originalTicketId)
                
            End If

            If dto.SplitByItem5OrderInfo.OrderDetails.Count > 0 Then

                dto.SplitByItem5OrderInfo.OrderDetails = ResetGuids(dto.SplitByItem5OrderInfo.OrderDetails)

                originalTicketId = Await SaveOrder(dto.SplitByItem5OrderInfo)
                orderDetails = Await GetOrderDetails(originalTicketId, 25, False, "")
                Await UpdateInventoryUsageTicketIds(dto.SplitByItem5OrderInfo.OrderDetails, orderDetails.ToList)
                Await UpdateInventoryAddedQty(originalTicketId)
                newTicketIds.Add(originalTicketId)
                
            End If

            Return newTicketIds
        Catch ex As Exception
            ' On any exception, the error is logged and Nothing is returned instead of a list.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try


    End Function

End Class
