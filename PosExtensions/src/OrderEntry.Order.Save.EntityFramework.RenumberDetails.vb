Partial Public Class OrderEntry
    ''' <summary>
    ''' Changes is renumber the oldOrderId to newOrderId for all active and inactive OrderDetails 
    ''' </summary>
    ''' <param name="oldOrderId"></param>
    ''' <param name="newOrderId"></param>
    ''' <returns></returns>
    Public Shared Async Function RenumberOrderDetailsForCombinedOrderEntityFramework(ByVal oldOrderId As Integer, ByVal newOrderId As Integer) As Task
        Try
            ' One update moves every row of the old order, active or inactive; if none match,
            ' nothing changes.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set TicketId = " & newOrderId & " Where TicketId = " & oldOrderId)
        Catch ex As Exception
            ' Errors are logged and swallowed, so the returned task always completes.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "RenumberOrderDetailsForCombinedOrderEntityFramework")
        End Try
    End Function

End Class
