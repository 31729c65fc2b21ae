' Reads and rearranges the guest checks in GuestCheckList, where each GuestCheck holds
' TicketDetail order items and each item holds its own Modifiers. The helpers look up an item's
' price or tax rate by OrderItemGuid, count items, change the guest count from a plus/minus
' control or a number pad, move the selected item to the next guest, re-price modifiers after a
' quantity change, and put items on hold. Most methods that change state finish with
' GetTotals(CurrentOrderInfo, GuestCheckList) so the order totals match the new state. Every
' method catches its own exceptions, logs them through ErrorLog.WriteErrorLog, and returns a
' fallback value instead of throwing.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports Dataservice
Imports Microsoft.VisualBasic.Strings
Imports PosExtensionsStandard
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Private Variables"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns True only when the collection holds exactly one modifier and that modifier's
    ''' ItemType is BottleDeposit. An empty collection, or one with two or more modifiers, gives
    ''' False. A null collection throws, and the catch turns that into False.
    ''' </summary>
    Private Function ModifierIsBottleDeposit(modifiers As ObservableCollection(Of TicketDetail)) As Boolean
        Try
            If modifiers.Count < 2 Then
                For Each mod1 In modifiers
                    ' The count check above guarantees this first element is the only one, so
                    ' returning on the first pass is enough.
                    Return mod1.ItemType = eItemTypeId.BottleDeposit
                Next
                Return False
            End If
            Return False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sums Qty times PriceEach for every item matching the guid that is neither Deleted nor
    ''' Voided, across all guest checks. For example, Qty 2 at 5.00 plus one 1.50 modifier gives 10
    ''' + 3 = 13 when IncludeModifiers is True.
    ''' </summary>
    Private Function GetSelectedOrderItemTotalPrice(IncludeModifiers As Boolean, OrderItemGuid As String) As Double
        Try
            Dim TotalPrice As Double = 0
            For Each g As GuestCheck In GuestCheckList
                For Each oi As TicketDetail In g.OrderItems
                    If oi.OrderItemGuid = OrderItemGuid AndAlso oi.ItemStatusID <> eItemStatusiD.Deleted AndAlso oi.ItemStatusID <> eItemStatusiD.Voided Then
                        TotalPrice += oi.Qty * oi.PriceEach
                        If IncludeModifiers Then
                            For Each m As TicketDetail In oi.Modifiers
                                ' Modifiers are scaled by the parent item's Qty, not by their own
                                ' Qty.
                                TotalPrice += oi.Qty * m.PriceEach
                            Next
                        End If
                    End If
                Next
            Next
            Return TotalPrice
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Counts top-level order items across all checks, including deleted and voided ones; modifiers
    ''' are not counted. Nothing returns 0.
    ''' </summary>
    Private Function GuestCheckOrderItemsCount(guestCheck As ObservableCollection(Of GuestCheck)) As Integer
        Try
            Dim retVal = 0
            If guestCheck IsNot Nothing Then
                retVal = (From g In guestCheck
                          From o In g.OrderItems).Count()
            End If
            Return retVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Private Sub GuestCountChangeMobile(id As String)
        Try
            ' Finds the highest guest ID that holds a check, ignoring 99999, with a floor of 1.
            ' For example, checks for guests 1 and 3 give 3.
            Dim FirstGuestNumber As Integer = 1
            For Each g In GuestCheckList
                If g.GuestID > FirstGuestNumber AndAlso g.GuestID <> 99999 Then
                    FirstGuestNumber = g.GuestID
                End If
            Next
            If id.ToLower() = "minus" Then
                ' Minus lowers the count only while it stays above both 1 and that highest guest
                ' ID. With 4 guests and a check for guest 3, one press gives 3 and further presses
                ' do nothing.
                If CurrentOrderInfo.Guests > 1 AndAlso CurrentOrderInfo.Guests > FirstGuestNumber Then
                    CurrentOrderInfo.Guests -= 1
                End If
            Else
                ' Any id other than "minus" adds a guest. The <= 25 test lets the count reach 26.
                If CurrentOrderInfo.Guests <= 25 Then
                    CurrentOrderInfo.Guests += 1
                End If
            End If
            SetCurrentGuestsText()
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub GuestCountChangeNumberPadButtonClicked(ButtonId As String)
        Try
            GuestCountChangeErrorVisible = False
            Select Case ButtonId
                Case "100"
                    ' OriginalGuestCount ends up as the number of guest checks minus one. For
                    ' example, 3 checks give 2, so entering 1 is rejected and 2 is accepted.
                    Dim OriginalGuestCount As Integer = 0
                    For Each g In GuestCheckList
                        OriginalGuestCount += 1
                    Next
                    OriginalGuestCount -= 1
                    ' Accepts only numeric text from 1 to 500 that is not below that count. On
                    ' rejection the error shows and the pad stays open; totals are recomputed
                    ' either way.
                    If IsNumeric(GuestCountChangeText) AndAlso (GuestCountChangeText > 0 And GuestCountChangeText < 501) AndAlso GuestCountChangeText >= OriginalGuestCount Then
                        CurrentOrderInfo.Guests = CInt(GuestCountChangeText)
                        SetCurrentGuestsText()
                        GuestCountChangeVisible = False
                    Else
                        GuestCountChangeErrorVisible = True
                    End If
                    GetTotals(CurrentOrderInfo, GuestCheckList)

                Case "99"
                    ' The code writes the backing field directly, so it raises the property change
                    ' by hand for the UI to refresh.
                    _GuestCountChangeText = String.Empty
                    OnPropertyChanged("GuestCountChangeText")
                Case "88" 'Cancel button
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    GuestCountChangeVisible = False
                Case Else
                    _GuestCountChangeText &= ButtonId.ToString
                    ' Drops one leading zero after each digit. A first press of 0 leaves the text
                    ' empty, and pressing 0 then 5 gives "5".
                    If Left(_GuestCountChangeText, 1) = "0" Then
                        _GuestCountChangeText = Right(_GuestCountChangeText, _GuestCountChangeText.Length - 1)
                    End If
                    OnPropertyChanged("GuestCountChangeText")
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the PriceEach of the first item with this guid, whatever its status, or 0 if none
    ''' matches.
    ''' </summary>
    Private Function OrderItemPriceEachFromOrderItemGuid(orderItemGuid As String) As Double

        Try
            For Each g In GuestCheckList
                For Each oi In g.OrderItems
                    If oi.OrderItemGuid = orderItemGuid Then
                        Return CDbl(oi.PriceEach)
                    End If
                Next
            Next
            Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the first matching item's tax rate ID. When no item matches or an error occurs, it
    ''' falls back to 1.
    ''' </summary>
    Private Function OrderItemTaxRateIDFromOrderItemGuid(OrderItemGuid As String) As Integer
        Try
            For Each g In GuestCheckList
                For Each oi In g.OrderItems
                    If oi.OrderItemGuid = OrderItemGuid Then
                        Return CInt(oi.TaxRateId)
                    End If
                Next
            Next
            Return 1

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    Public Sub AssignToNextGuest()
        Try
            ' Moves the item to the next guest and wraps past the guest count. For example, with 3
            ' guests an item on guest 3 goes to guest 1.
            SelectedOrderItem.GuestId = If(SelectedOrderItem.GuestId + 1 > CurrentOrderInfo.Guests, 1, SelectedOrderItem.GuestId + 1)
            CurrentOrderInfo.CurrentGuestId = SelectedOrderItem.GuestId.GetValueOrDefault
            SetCurrentGuestsText()
            ' These placeholder settings are replaced by the item's clone when the selected item
            ' is found below.
            Dim SelectedOrderItemClone As New TicketDetail
            SelectedOrderItemClone.ItemNameLength = itemNameLength
            SelectedOrderItemClone.AppThemeDark = AppTheme.AppThemeDark.ToString
            Dim AssignToNextGuestDone As Boolean = False
            Dim AddComplete As Boolean = False
            For Each g As GuestCheck In GuestCheckList
                For Each oi In g.OrderItems
                    If oi.OrderItemGuid = SelectedOrderItem.OrderItemGuid Then
                        oi.GuestId = SelectedOrderItem.GuestId
                        For Each m In oi.Modifiers
                            m.GuestId = SelectedOrderItem.GuestId
                        Next
                        ' The clone is taken after the new GuestId is stamped on the item and its
                        ' modifiers, so the copy carries the new guest.
                        SelectedOrderItemClone = oi.Clone
                        ' Removing from a collection that is being enumerated is only workable
                        ' because both loops exit right after. An emptied check is also dropped
                        ' from GuestCheckList here.
                        g.OrderItems.Remove(oi)
                        If g.OrderItems.Count = 0 Then
                            GuestCheckList.Remove(g)
                        End If
                        AssignToNextGuestDone = True
                        Exit For
                    End If
                Next
                If AssignToNextGuestDone Then
                    Exit For
                End If
            Next
            'add to the next guest existing guest list
            For Each g As GuestCheck In GuestCheckList
                ' This loop body runs at most once, because each branch exits. It adds the clone
                ' to the check whose GuestID matches, or to a new check when none does.
                AddComplete = False
                For Each c As GuestCheck In GuestCheckList
                    If c.GuestID = SelectedOrderItem.GuestId Then
                        c.OrderItems.Add(SelectedOrderItemClone)
                        AddComplete = True
                        Exit For
                    End If
                Next
                If AddComplete = False Then
                    Dim newguestcheck As New GuestCheck With {.GuestID = SelectedOrderItem.GuestId.GetValueOrDefault}
                    newguestcheck.OrderItems.Add(SelectedOrderItemClone)
                    GuestCheckList.Add(newguestcheck)
                    AddComplete = True
                    Exit For
                End If
                If AddComplete Then
                    Exit For
                End If
            Next
            ' Covers an empty GuestCheckList, for example after the moved item's check was the
            ' only one and was removed.
            If AddComplete = False Then
                Dim newguestcheck As New GuestCheck With {.GuestID = SelectedOrderItem.GuestId.GetValueOrDefault}
                newguestcheck.OrderItems.Add(SelectedOrderItemClone)
                GuestCheckList.Add(newguestcheck)
                AddComplete = True
            End If
            GetTotals(CurrentOrderInfo, GuestCheckList)
            FormatSimpleGuestCheck()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub UpdateQuantity()
        Try
            SetCurrentGuestsText()
            Dim SelectedOrderItemClone As New TicketDetail
            SelectedOrderItemClone.ItemNameLength = itemNameLength
            SelectedOrderItemClone.AppThemeDark = AppTheme.AppThemeDark.ToString
            Dim QtyHasBeenChanged As Boolean = False
            ' The total is rounded to 2 decimals through FormatNumber and then converted back. For
            ' example, Qty 3 at 2.499 gives 7.497, which becomes 7.5.
            SelectedOrderItem.PriceTotal = CDbl(FormatNumber((SelectedOrderItem.Qty * SelectedOrderItem.PriceEach), 2))
            For Each m As TicketDetail In SelectedOrderItem.Modifiers
                ' Modifiers take the parent's quantity, and their totals are rounded the same way.
                m.Qty = SelectedOrderItem.Qty
                m.PriceTotal = CDbl(FormatNumber(SelectedOrderItem.Qty * m.PriceEach, 2))
            Next
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub HoldAll()
        Try
            For Each g As GuestCheck In GuestCheckList
                For Each oi As TicketDetail In g.OrderItems
                    ' Only NotHeld items become OnHold. Every other status is left as it was.
                    oi.ItemStatusID = If(oi.ItemStatusID = eItemStatusiD.NotHeld, eItemStatusiD.OnHold, oi.ItemStatusID)
                Next
            Next
            GetTotals(CurrentOrderInfo, GuestCheckList)
            FormatSimpleGuestCheck()
            ' Reports success through a snackbar message, then sends a pop message to whatever
            ' recipient is registered for it.
            WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = TT_HOLDALL & " " & TT_OK, .TextColor = "white", .BackgroundColor = "darkgreen"})
            WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
