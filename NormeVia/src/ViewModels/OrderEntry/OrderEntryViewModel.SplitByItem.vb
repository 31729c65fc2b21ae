' Runs split-by-item mode. Here GuestCheckList is check 1 and GuestCheckList2 to GuestCheckList5
' are checks 2 to 5. ShowSplitByItem sets up four blank tickets copied from the current order,
' puts every item of check 1 under guest 1 with split buttons, and computes totals. Twenty click
' handlers, one for each ordered pair of distinct checks, pass an item's guid to SplitByItemMove.
' That method moves the item together with its modifiers and recomputes totals after each move.
' SetTabletIDList fills a separate lookup list.
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Each ticket for checks 2 to 5 copies the user, order type, customer, seating chart and guest
    ''' count from CurrentOrderInfo. OrderId is set to 0 instead of being copied. Check 1 keeps
    ''' CurrentOrderInfo itself. Calling this again discards any earlier split tickets.
    ''' </summary>
    Private Sub SplitByItemInitializeOrderInfo()
        Try
            SplitByItem2OrderInfo = New Ticket
            SplitByItem3OrderInfo = New Ticket
            SplitByItem4OrderInfo = New Ticket
            SplitByItem5OrderInfo = New Ticket

            With SplitByItem2OrderInfo
                .UserId = CurrentOrderInfo.UserId
                .OrderTypeId = CurrentOrderInfo.OrderTypeId
                .OrderId = 0
                .CustomerDetailsId = CurrentOrderInfo.CustomerDetailsId
                .SeatingChartId = CurrentOrderInfo.SeatingChartId
                .Guests = CurrentOrderInfo.Guests
                ' SplitUserId records the logged-in user, while UserId keeps the user of the
                ' original order.
                .SplitUserId = CurrentUser.UserId
            End With

            With SplitByItem3OrderInfo
                .UserId = CurrentOrderInfo.UserId
                .OrderTypeId = CurrentOrderInfo.OrderTypeId
                .OrderId = 0
                .CustomerDetailsId = CurrentOrderInfo.CustomerDetailsId
                .SeatingChartId = CurrentOrderInfo.SeatingChartId
                .Guests = CurrentOrderInfo.Guests
                .SplitUserId = CurrentUser.UserId
            End With

            With SplitByItem4OrderInfo
                .UserId = CurrentOrderInfo.UserId
                .OrderTypeId = CurrentOrderInfo.OrderTypeId
                .OrderId = 0
                .CustomerDetailsId = CurrentOrderInfo.CustomerDetailsId
                .SeatingChartId = CurrentOrderInfo.SeatingChartId
                .Guests = CurrentOrderInfo.Guests
                .SplitUserId = CurrentUser.UserId
            End With

            With SplitByItem5OrderInfo
                .UserId = CurrentOrderInfo.UserId
                .OrderTypeId = CurrentOrderInfo.OrderTypeId
                .OrderId = 0
                .CustomerDetailsId = CurrentOrderInfo.CustomerDetailsId
                .SeatingChartId = CurrentOrderInfo.SeatingChartId
                .Guests = CurrentOrderInfo.Guests
                .SplitUserId = CurrentUser.UserId
            End With

        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts are hidden and the split tickets reset before check 1 is changed, so entering the
    ''' mode twice starts from fresh tickets.
    ''' </summary>
    Private Sub ShowSplitByItem()
        Try
            HideAllPrompts()
            SplitByItemInitializeOrderInfo()
            SplitByItemVisible = True
            GuestCountChangeVisible = False
            'no need for BDGuestCheckColumn since it will be in a full new component
            BDGuestCheckColumn = 0
            BDGuestCheckColumnSpan = 7
            TransferButtonEnabled = False

            ' Only items reached through GuestCheckList are reset. Items already in checks 2 to 5
            ' keep their ids and guest numbers.
            For Each g In GuestCheckList
                'set all guests to 1 and add Guest Buttons
                For Each od In g.OrderItems
                    ' TicketDetailsId is cleared on each item and on each of its modifiers.
                    od.TicketDetailsId = 0
                    od.SplitButtonsVisible = True
                    od.GuestId = 1

                    ' Modifiers get no guest number or buttons of their own. They live inside
                    ' od.Modifiers, so they move with their parent item.
                    For Each d As TicketDetail In od.Modifiers
                        'do not split modifiers for now
                        d.TicketDetailsId = 0
                    Next
                Next
            Next

            SplitByItemVisible = True
            SetSeparatorVisibility(GuestCheckList)
            ' Totals are computed for CurrentOrderInfo against check 1 only.
            GetTotals(CurrentOrderInfo, GuestCheckList)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the item with the given OrderItemGuid, with its modifiers, from one split check to
    ''' another (all items of a split check are guest 1), then works out the order totals again.
    ''' </summary>
    Private Sub SplitByItemMove(orderItemGuid As String, fromList As System.Collections.ObjectModel.ObservableCollection(Of GuestCheck), toList As System.Collections.ObjectModel.ObservableCollection(Of GuestCheck))
        Try
            For Each gc In fromList
                ' Checks are searched in order, and only the first item with this guid is moved,
                ' because Exit For stops the loop. If no check holds the guid, nothing moves, but
                ' separators and totals are still recomputed.
                Dim item = gc.OrderItems.FirstOrDefault(Function(x) x.OrderItemGuid = orderItemGuid)
                If item Is Nothing Then Continue For
                gc.OrderItems.Remove(item)
                ' An empty target gets a new guest 1 check. Items are always appended to the
                ' target's first check, even when it holds several checks.
                If toList.Count = 0 Then toList.Add(New GuestCheck With {.GuestID = 1})
                toList(0).OrderItems.Add(item)
                Exit For
            Next
            SetSeparatorVisibility(fromList)
            SetSeparatorVisibility(toList)
            ' Totals are always recomputed from CurrentOrderInfo and check 1, whichever lists took
            ' part in the move.
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' In each handler name the first number is the source check and the second the target. Check 1
    ''' maps to GuestCheckList, and checks 2 to 5 map to GuestCheckList2 to GuestCheckList5.
    ''' </summary>
    Private Sub SplitByItem_1_To_2_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList, GuestCheckList2)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_1_To_3_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList, GuestCheckList3)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_1_To_4_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList, GuestCheckList4)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_1_To_5_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList, GuestCheckList5)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handlers for moves out of check 2 follow, then checks 3, 4 and 5. Each source has one
    ''' handler for every other check.
    ''' </summary>
    Private Sub SplitByItem_2_To_1_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList2, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_2_To_3_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList2, GuestCheckList3)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_2_To_4_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList2, GuestCheckList4)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_2_To_5_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList2, GuestCheckList5)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SplitByItem_3_To_1_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList3, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_3_To_2_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList3, GuestCheckList2)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_3_To_4_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList3, GuestCheckList4)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_3_To_5_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList3, GuestCheckList5)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SplitByItem_4_To_1_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList4, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_4_To_2_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList4, GuestCheckList2)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_4_To_3_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList4, GuestCheckList3)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_4_To_5_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList4, GuestCheckList5)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SplitByItem_5_To_1_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList5, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_5_To_2_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList5, GuestCheckList2)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_5_To_3_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList5, GuestCheckList3)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub SplitByItem_5_To_4_Clicked(OrderItemGuid As String)
        Try
            SplitByItemMove(OrderItemGuid, GuestCheckList5, GuestCheckList4)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Values run from 51 to 70 and each description is the value minus 50. For example, 51 is
    ''' shown as "1" and 70 as "20", giving twenty entries.
    ''' </summary>
    Private Sub SetTabletIDList()
        Dim l = New List(Of DescriptionIntegerValuePair)
        For i = 51 To 70
            l.Add(New DescriptionIntegerValuePair With {.Value = i, .Description = (i - 50).ToString()})
        Next
        ' TabletIDList is given a new copy of the built list.
        TabletIDList = New List(Of DescriptionIntegerValuePair)(l)
    End Sub

End Class
End Namespace
