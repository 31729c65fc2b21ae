' Supports splitting a check by item: one helper totals order items across a set of guest checks,
' the other gives each ticket detail and its modifiers a fresh Guid and zeroed ids.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

#Region "Split By Item"
    ''' <summary>
    ''' This gets the total number of orderitems in the set of guestchecks
    ''' </summary>
    Private Shared Function GuestCheckOrderItemsCountX(ByVal guestCheckList As List(Of GuestCheck)) As Integer
        Try

            ' Each check's OrderItems are flattened into one sequence; a null list or null
            ' OrderItems throws and, after logging, gives 0.
            Return (From g In guestCheckList
                    From o In g.OrderItems
                    Select g, o).Count


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Private Shared Function ResetGuids(orderDetails As List(Of TicketDetail)) As List(Of TicketDetail)
        Try
            'clear out the old ids
            For Each orderItem In orderDetails
                ' One new Guid is shared by the item and all its modifiers, so they keep matching
                ' each other.
                Dim itemGuid As String = Guid.NewGuid.ToString()
                orderItem.OrderItemGuid = itemGuid
                orderItem.TicketDetailsId = 0
                For Each modifier In orderItem.Modifiers
                    modifier.OrderItemGuid = itemGuid
                    modifier.TicketDetailsId = 0
                Next
            Next
            ' The input list is changed in place and returned as the same list.
            Return orderDetails
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure an empty list is returned, not the partly changed input.
            Return New List(Of TicketDetail)
        End Try
    End Function
#End Region 'Split by Item

End Class
