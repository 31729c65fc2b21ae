Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel


#Region "Item Actions"
    ''' <summary> 
    ''' Sets given item's hold status based on the input bool, then updates displays. 
    ''' </summary>
    Private Sub HoldItem(hold As Boolean)
        Try
            ' Status 2 marks the item held and 0 active, so exactly one of the two button flags
            ' below ends up True.
            SelectedOrderItem.ItemStatusID = If(hold, LormeTia.Enums.eItemStatusID.HoldItem, LormeTia.Enums.eItemStatusID.NewItem)
            ChangeQuantityHoldItemVisible = If(SelectedOrderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.NewItem, True, False)
            ChangeQuantityHoldItemUndoVisible = If(SelectedOrderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.HoldItem, True, False)
            ' Totals are recomputed because the status of a line has just changed.
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' This overload and the ConcurrentQueue one below have the same body, so a change to one must
    ''' be made to both.
    ''' </summary>
    Private Sub SetSeparatorVisibility(ByRef gl As ObservableCollection(Of GuestCheck))
        Try
            Dim Index As Integer = 0
            'If this order type shows guest selector then set the visibility of line separator based on if last item on guest check
            If CurrentOrderInfo.OrderType Is Nothing Then Exit Sub
            For Each gc As GuestCheck In gl
                Index = 0
                For Each oi As TicketDetail In gc.OrderItems
                    Index += 1
                    If CurrentOrderInfo.OrderType.ShowGuestSelect.GetValueOrDefault Then
                        ' Index counts from 1, so only the last item on each check gets no
                        ' separator; with 3 items the values are True, True, False.
                        oi.SeparatorVisible = Index < gc.OrderItems.Count
                    Else
                        oi.SeparatorVisible = True  'always set these visible when not showing guestcheck select
                    End If
                    ' Split buttons on each line follow whether the split-by-item prompt is open.
                    oi.SplitButtonsVisible = If(SplitByItemVisible, True, False)
                Next
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same rules as the ObservableCollection overload, for guest checks held in a ConcurrentQueue.
    ''' </summary>
    Private Sub SetSeparatorVisibility(ByRef gl As ConcurrentQueue(Of GuestCheck))
        Try
            Dim Index As Integer = 0
            'If this order type shows guest selector then set the visibility of line separator based on if last item on guest check
            If CurrentOrderInfo.OrderType Is Nothing Then Exit Sub
            For Each gc As GuestCheck In gl
                Index = 0
                For Each oi As TicketDetail In gc.OrderItems
                    Index += 1
                    If CurrentOrderInfo.OrderType.ShowGuestSelect.GetValueOrDefault Then
                        oi.SeparatorVisible = Index < gc.OrderItems.Count
                    Else
                        oi.SeparatorVisible = True  'always set these visible when not showing guestcheck select
                    End If
                    oi.SplitButtonsVisible = If(SplitByItemVisible, True, False)
                Next
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    Public Sub AddOrderItemGuestName(ByVal guestName As String)
        Try
            ' An item with no GuestId falls back to 0, so the name then goes to guest check 0 if
            ' one exists.
            Dim gid As Integer = SelectedOrderItem.GuestId.GetValueOrDefault

            For Each gc As GuestCheck In GuestCheckList
                If gc.GuestID = gid Then
                    gc.GuestName = guestName
                    For Each TicketDetail As TicketDetail In gc.OrderItems
                        TicketDetail.GuestName = guestName
                    Next
                    ' Only the first check with a matching GuestID is renamed.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ' Add notes to current selected OrderItem.
    Public Sub AddOrderItemNote(ByVal itemNotes As String)
        Try
            SelectedOrderItem.ItemNotes = itemNotes
            FormatSimpleGuestCheck()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


End Class
End Namespace
