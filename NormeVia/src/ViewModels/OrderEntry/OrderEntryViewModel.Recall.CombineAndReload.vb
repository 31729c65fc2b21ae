' Rebuilds a recalled order's state on the view model. RecallOrderGetDiscounts turns each logged
' discount into a Discount and adds it to DiscountsCurrentList. RecallOrderToCombine groups an
' order's ticket lines into guest checks, then attaches modifiers to their parent lines, so
' another order's lines can be merged into the current checks. ReloadOrder restarts the current
' order from CurrentOrderInfo through StartOrder. Each method catches every exception, writes it
' to ErrorLog and returns normally, so callers cannot tell a failed recall from an empty one.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel
#Region "Recall Functions"

    ''' <summary>
    ''' Fetches the discount log for orderId and builds one Discount per entry, skipping any whose
    ''' id is already in DiscountsCurrentList.
    ''' </summary>
    Private Async Function RecallOrderGetDiscounts(ByVal orderId As Integer) As Task
        Try
            Dim deductOnRecall As Boolean

            For Each dLog As DiscountsLog In Await HttpClient.GetDiscountsLog(orderId)
                Dim discount As New Discount()

                ' Ids 99999 and 88888 take their amount from the log and get manualDiscountText as
                ' their name. Any other id is looked up in DiscountsAllList.
                discount.DiscountId = dLog.DiscountId.GetValueOrDefault()
                'set the amount of the discount to the total amount of the discount eventthough in theory it's a percentage and not an amount

                If (discount.DiscountId = 99999 Or discount.DiscountId = 88888) Then
                    ' The logged total is converted to a pre-tax amount only when VatTax,
                    ' deductFixedDiscountFromVatTotal and deductOnRecall are all set. Otherwise it
                    ' is used as logged.
                    If (VatTax And deductFixedDiscountFromVatTotal And deductOnRecall) Then
                        discount.Amount = CalculateAmountBeforeTax(dLog.TotalAmount, dLog.TaxRateId)
                    Else
                        discount.Amount = dLog.TotalAmount
                    End If
                    discount.DiscountName = manualDiscountText
                    ' 99999 gives Calculation 0 and 88888 gives 1.
                    discount.Calculation = If(discount.DiscountId = 99999, 0, 1)
                    discount.MenuItemAssignment = False
                Else
                    ' Each field is read by its own query. An id not in DiscountsAllList leaves
                    ' the defaults: 0 amount, Nothing name, 0 calculation and False assignment.
                    discount.Amount = (From x In DiscountsAllList Where x.DiscountId = discount.DiscountId Select x.Amount).FirstOrDefault()
                    discount.DiscountName = (From x In DiscountsAllList Where x.DiscountId = discount.DiscountId Select x.DiscountName).FirstOrDefault()

                    discount.Calculation = (From x In DiscountsAllList Where x.DiscountId = discount.DiscountId Select x.Calculation).FirstOrDefault()
                    discount.MenuItemAssignment = (From x In DiscountsAllList Where x.DiscountId = discount.DiscountId Select x.MenuItemAssignment).FirstOrDefault()
                End If

                discount.UserId = dLog.UserId
                discount.CurrentDiscountItemTaxRateId = dLog.TaxRateId.GetValueOrDefault()
                discount.CurrentDiscountAmount = dLog.TotalAmount.GetValueOrDefault()
                discount.CurrentDiscountItemCount = dLog.TotalItems.GetValueOrDefault()
                discount.CurrentDiscountGuid = Guid.NewGuid().ToString
                ' A logged total of 5 over 2 items gives FormatCurrency(5) followed by " (2)". The
                ' currency format depends on the current culture.
                discount.DiscountCalculationAmountDescription = FormatCurrency(discount.CurrentDiscountAmount) & " (" & discount.CurrentDiscountItemCount & ")"

                If dLog.DiscountId <> 99999 AndAlso dLog.DiscountId <> 88888 Then
                    Dim dItem = (From x In DiscountsAllList Where x.DiscountId = discount.DiscountId).FirstOrDefault()
                    ' For list discounts the entry from DiscountsAllList replaces the object built
                    ' above, so the log's amount, item count and user are not carried over. An id
                    ' missing from that list gives Nothing here, and the object built above is kept.
                    If dItem IsNot Nothing Then discount = dItem
                End If
                ' Two log entries with the same id give only one list entry, because the second is
                ' found by DiscountAlreadyOnList.
                If Not DiscountAlreadyOnList(discount.DiscountId, DiscountsCurrentList.ToList) Then DiscountsCurrentList.Add(discount)
            Next

            ' Raised once after the loop, so the view refreshes the whole list instead of once per
            ' entry.
            OnPropertyChanged(NameOf(DiscountsCurrentList))

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function RecallOrderToCombine(ByVal orderId As Integer) As Task
        Try
            Dim gc As GuestCheck
            Dim foundGuest As Boolean
            ' Returns menu lines and modifier lines together in one flat list. They are split by
            ' IsModifier below.
            Dim orderDetails = Await HttpClient.GetOrderDetails(orderId, itemNameLength, False, Dataservice.AppTheme.AppThemeDarkString)
            For Each ticketDetail As TicketDetail In orderDetails
                ' Type 0 is labelled as a fixed discount. Any other type is labelled as a
                ' percentage.
                If ticketDetail.LineItemDiscountAmount > 0 Then ticketDetail.LineItemDiscountText = If(ticketDetail.LineItemDiscountType = 0, TT_FIXEDDISCOUNT, TT_PERCENTAGEDISCOUNT)
            Next
            Dim orderMenuItems = From x In orderDetails Where Not x.IsModifier

            If orderMenuItems.Count > 0 Then
                For Each ticketDetail As TicketDetail In orderMenuItems
                    If combos.Count > 0 Then
                        ' MenuCategoryId is filled only when combos exist. An item id not found in
                        ' RegularMenuItems gives 0.
                        If ticketDetail.ItemType = eItemTypeId.MenuItem Then ticketDetail.MenuCategoryId = (From x In RegularMenuItems Where x.RegularItemId = ticketDetail.ItemId Select x.MenuCategoryId.Value).FirstOrDefault

                    End If
                    ' Lines from another order lose their detail id, so they are treated as new
                    ' lines of the current order.
                    If orderId <> CurrentOrderInfo.OrderId Then ticketDetail.TicketDetailsId = 0

                    If ticketDetail.Modifiers Is Nothing Then ticketDetail.Modifiers = New ObservableCollection(Of TicketDetail)
                    foundGuest = False
                    ' The line goes to the first check whose GuestID matches. If none matches, a
                    ' new check is created below, with a missing guest id stored as 0.
                    For Each gc In GuestCheckList
                        If gc.GuestID = ticketDetail.GuestId Then
                            gc.OrderItems.Add(ticketDetail)
                            foundGuest = True
                            Exit For
                        End If
                    Next

                    If Not foundGuest Then
                        gc = New GuestCheck
                        gc.GuestID = ticketDetail.GuestId.GetValueOrDefault()
                        gc.OrderItems.Add(ticketDetail)
                        GuestCheckList.Add(gc)
                    End If
                Next

            End If

            'modifiers
            Dim orderModifiers = From x In orderDetails Where x.IsModifier

            ' Modifiers are handled after all menu lines, so their parents are already in
            ' GuestCheckList. They are matched by OrderItemGuid. A modifier is added to every
            ' matching item, and a modifier with no match is dropped.
            If orderModifiers.Count > 0 Then
                For Each ticketDetail As TicketDetail In orderModifiers
                    If orderId <> CurrentOrderInfo.OrderId Then ticketDetail.TicketDetailsId = 0
                    For Each gc In GuestCheckList
                        For Each item In gc.OrderItems
                            If item.OrderItemGuid = ticketDetail.OrderItemGuid Then
                                If item.Modifiers Is Nothing Then item.Modifiers = New ObservableCollection(Of TicketDetail)
                                item.Modifiers.Add(ticketDetail)
                            End If
                        Next
                    Next
                Next
            End If
            ' Runs after the grouping so that it sees the final set of checks.
            SetSeparatorVisibility(GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds StartOrderArgs from CurrentOrderInfo and runs StartOrder again, which reloads the
    ''' current order from the server.
    ''' </summary>
    Private Async Function ReloadOrder() As Task
        Try
            'rerun starting an order
            'the server will already have the data we need
            Dim startArgs As New StartOrderArgs
            With startArgs
                .OrderTypeId = CurrentOrderInfo.OrderTypeId
                .OrderId = CurrentOrderInfo.OrderId
                .CustomerDetailsId = CurrentOrderInfo.CustomerDetailsId
                .DeliveryZoneId = CurrentOrderInfo.DeliveryZoneId
                .SeatingChartID = CurrentOrderInfo.SeatingChartId
                .GuestCount = CurrentOrderInfo.Guests
                .IsReorder = False
                .TaxExemptCustomer = CurrentOrderInfo.TaxExempt
                ' A missing loyalty card id is sent as 0. The track is cleared, so any loyalty
                ' lookup depends on the id alone.
                .LoyaltyCardId = If(CurrentOrderInfo.LoyaltyCardId, 0)
                .LoyaltyCardTrack = String.Empty
                .StoreId = CurrentOrderInfo.StoreId
            End With
            Await StartOrder(startArgs, False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region
End Class
End Namespace
