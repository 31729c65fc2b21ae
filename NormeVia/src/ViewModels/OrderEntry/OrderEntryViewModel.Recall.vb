' Loads a saved order from the server into the order-entry view model, either to continue it or,
' when isReorder is set, to start a new order copied from it. RecallOrder first sets the order
' header, its order type, loyalty card and delay time. It then fetches the ticket lines and fills
' tax, discount and special-price data from the regular and bar menu lists. Lines are grouped into
' guest checks by guest id, and lines of item type 5 are attached as modifiers to the parent line
' with the same OrderItemGuid. The grouped checks replace GuestCheckList.
Imports System.Collections.ObjectModel

Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports LormeTia

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Async Function RecallOrder(orderId As Integer, isReorder As Boolean) As Task
        Try

            Dim newGuestCheck As GuestCheck
            Dim isGuestIdFound As Boolean = False
            Dim guestChecks As New ObservableCollection(Of GuestCheck)

            ' The header is assigned before the details are fetched, so if a later call throws,
            ' CurrentOrderInfo holds the recalled order while GuestCheckList keeps its previous
            ' content.
            CurrentOrderInfo = Await HttpClient.GetOrder(orderId)

            ' Len returns 0 for Nothing as well as for an empty name, so both get the add-name
            ' text.
            CurrentOrderInfo.AddEditNameButtonText = If(Len(CurrentOrderInfo.CustomerName) > 0, TT_CHANGENAME, TT_ADDNAME) 'Translation

            ' This is the order's own type, and is Nothing when no type has its id.
            CurrentOrderInfo.OrderType = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = CurrentOrderInfo.OrderTypeId).FirstOrDefault()
            Await SetLoyaltyCard()

            ' A missing delay flag becomes False and a missing date becomes the default DateTime.
            SetDelayOrderDateTime(CurrentOrderInfo.DelayOrder.GetValueOrDefault(), CurrentOrderInfo.DelayOrderDateTime.GetValueOrDefault())

            Dim TicketDetails As IEnumerable(Of TicketDetail) = Await HttpClient.GetOrderDetails(orderId, itemNameLength, False, Dataservice.AppTheme.AppThemeDarkString)

            For Each detail As TicketDetail In TicketDetails
                ' For a reorder, each line loses its detail id and comp user, is marked as a new
                ' item, and takes the current user and theme.
                If isReorder Then
                    detail.TicketDetailsId = 0
                    detail.ItemStatusID = eItemStatusID.NewItem
                    detail.AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString
                    detail.UserId = CurrentUser.UserId
                    detail.CompUserId = 0
                End If

                ' Discount type 0 gets the fixed text and any other type gets the percentage text.
                ' Lines without a positive discount keep their incoming text.
                If detail.LineItemDiscountAmount > 0 Then
                    detail.LineItemDiscountText = If(detail.LineItemDiscountType = 0, TT_FIXEDDISCOUNT, TT_PERCENTAGEDISCOUNT)
                End If
            Next

            ' Item type 5 lines are modifiers handled in the second pass. Every other line is a
            ' parent. The query is deferred, so Count and For Each each re-enumerate
            ' TicketDetails.
            Dim ParentctList = From t As TicketDetail In TicketDetails Where t.ItemType <> 5
            If ParentctList.Count > 0 Then
                For Each tdl As TicketDetail In ParentctList
                    ' Held items come back as new items, and every other status is kept.
                    tdl.ItemStatusID = If(tdl.ItemStatusID = eItemStatusID.HoldItem, eItemStatusID.NewItem, tdl.ItemStatusID)

                    ' The category lookup runs only when combos has entries, and an item missing
                    ' from the menu gets category 0.
                    If combos.Count > 0 Then
                        If tdl.ItemType = LormeTia.Enums.eItemTypeId.ITEM Then
                            tdl.MenuCategoryId = (From rm In RegularMenuItems Where rm.RegularItemId = tdl.ItemId Select rm.MenuCategoryId).DefaultIfEmpty(0).FirstOrDefault
                        End If
                    End If
                    Dim IsTakeoutNonTaxable As Boolean = False
                    Dim ExcludeFromDiscounts As Boolean = False
                    If tdl.ItemType = LormeTia.Enums.eItemTypeId.ITEM Then
                        ' If the regular-menu lookup throws, the item is treated as taxable for
                        ' takeout and open to discounts.
                        Try
                            IsTakeoutNonTaxable = (From rm As RegularMenu In RegularMenuItems Where rm.RegularItemId = tdl.ItemId Select isNonTaxable = rm.TakeoutNonTaxable).DefaultIfEmpty(False).FirstOrDefault
                            ExcludeFromDiscounts = (From rm As RegularMenu In RegularMenuItems Where rm.RegularItemId = tdl.ItemId Select isExcluded = rm.ExcludeFromDiscounts).DefaultIfEmpty(False).FirstOrDefault
                        Catch ex As Exception
                            IsTakeoutNonTaxable = False
                            ExcludeFromDiscounts = False
                        End Try
                    ElseIf tdl.ItemType = LormeTia.Enums.eItemTypeId.BARITEM Then
                        IsTakeoutNonTaxable = (From rm As BarMenu In barMenuItems Where rm.BarItemId = tdl.ItemId Select isNonTaxable = rm.IsTakeOutNonTaxable).DefaultIfEmpty(False).FirstOrDefault
                        ExcludeFromDiscounts = (From rm As BarMenu In barMenuItems Where rm.BarItemId = tdl.ItemId Select isExcluded = rm.ExcludeFromDiscounts).DefaultIfEmpty(False).FirstOrDefault
                    End If
                    tdl.TakeoutNonTaxable = IsTakeoutNonTaxable
                    tdl.ExcludeFromDiscounts = ExcludeFromDiscounts
                    ' The outer test passes for Nothing or True, but the inner test needs
                    ' HasValue, so the text is set only for an explicit True. An item missing from
                    ' the menu shows a regular price of 0.
                    If Not tdl.IsSpecialPrice.HasValue OrElse tdl.IsSpecialPrice Then
                        If DisplayPriceRuleMessage AndAlso tdl.IsSpecialPrice.HasValue Then
                            If tdl.ItemType = eItemTypeId.ITEM Then
                                tdl.SpecialPriceText = TT_SPECIALPRICE & " (" & TT_REGULARPRICE & " " & FormatCurrency((From rm As RegularMenu In RegularMenuItems Where rm.RegularItemId = tdl.ItemId Select rm.Price).DefaultIfEmpty(0).FirstOrDefault, -1) & ")"
                            ElseIf tdl.ItemType = eItemTypeId.BARITEM Then
                                tdl.SpecialPriceText = TT_SPECIALPRICE & " (" & TT_REGULARPRICE & " " & FormatCurrency((From rm As BarMenu In barMenuItems Where rm.BarItemId = tdl.ItemId Select rm.Price).DefaultIfEmpty(0).FirstOrDefault, -1) & ")"
                            End If
                        End If
                    End If

                    If tdl.Modifiers Is Nothing Then
                        tdl.Modifiers = New ObservableCollection(Of TicketDetail)
                    End If
                    isGuestIdFound = False

                    ' GuestId is nullable, and items without a guest are grouped in the check
                    ' with GuestID 0.
                    For Each gc As GuestCheck In guestChecks
                        ' For example, lines with GuestId Nothing, 2, Nothing make check 0 holding
                        ' the first and third lines and check 2 holding the second, in first-seen
                        ' order. Each check takes its name from its first line.
                        If gc.GuestID = tdl.GuestId.GetValueOrDefault() Then
                            gc.OrderItems.Add(tdl)
                            isGuestIdFound = True
                            Exit For
                        End If
                    Next

                    If isGuestIdFound = False Then
                        newGuestCheck = New GuestCheck()
                        newGuestCheck.GuestID = tdl.GuestId.GetValueOrDefault()
                        newGuestCheck.GuestName = tdl.GuestName
                        newGuestCheck.OrderItems.Add(tdl)
                        guestChecks.Add(newGuestCheck)
                    End If

                Next
            End If

            ' Each modifier is matched against every item of every check by OrderItemGuid. One
            ' with no match is dropped, and one matching several parents is added to each. It
            ' takes the parent's colour and status, so modifiers of a held parent also become new.
            Dim ctList = From t As TicketDetail In TicketDetails Where t.ItemType = 5
            If ctList.Count > 0 Then
                For Each tdl As TicketDetail In ctList
                    For Each gc As GuestCheck In guestChecks
                        For Each t As TicketDetail In gc.OrderItems
                            If t.OrderItemGuid = tdl.OrderItemGuid Then
                                If t.Modifiers Is Nothing Then
                                    t.Modifiers = New ObservableCollection(Of TicketDetail)
                                End If
                                tdl.ForegroundColor = t.ForegroundColor
                                tdl.ItemStatusID = t.ItemStatusID
                                t.Modifiers.Add(tdl)
                            End If
                        Next
                    Next
                Next
            End If

            SetSeparatorVisibility(guestChecks)

            ' A new collection replaces the property rather than the old one being edited in
            ' place.
            GuestCheckList = New ObservableCollection(Of GuestCheck)(guestChecks)

            ' The header ids are reset last, after the lines have been grouped.
            If isReorder Then
                CurrentOrderInfo.OrderId = 0 'reset the order id 
                CurrentOrderInfo.UserId = CurrentUser.UserId
                CurrentOrderInfo.DeliveryStatus = 0 'IsAddressed false = 0
            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown, so an awaiting caller sees normal completion.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
