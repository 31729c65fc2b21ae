' Starts either a brand-new order or a recalled one in the order-entry view model. It clears the
' refund, split, combine and discount state, copies the StartOrderArgs values into locals and
' builds a fresh Ticket in CurrentOrderInfo. It then either calls RecallOrder (order id above
' zero) or may open the guest popup, applies automatic discounts, and fills in the order type,
' table, header, icon and button states. Steps after the recall read what RecallOrder loaded into
' CurrentOrderInfo, so the ticket must be built before the recall. Any exception is logged, and
' the hide-center-screens message is sent on both the success and failure paths.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits Base.BaseViewModel

    ''' <summary>
    ''' Create a new order or open a recalled one
    ''' </summary>
    ''' <param name="params"></param>
    ''' <param name="suppressCustomerNamePrompt"></param>
    Public Async Function StartOrder(params As StartOrderArgs, Optional suppressCustomerNamePrompt As Boolean = False) As Task

        Dim loyaltyCardTrack = String.Empty

        Try
            ' reset quick sale options, refund etc.
            isSplitOrder = False
            isCombineOrder = False
            IsRefund = False
            RefundReturnToInventory = False
            CurrentGuestFilter = False
            DiscountOneTimeMethod = 0
            DiscountAmountText = String.Empty


            ' The argument values are copied into locals because params is set to Nothing just
            ' below, and everything after that reads these locals.
            Dim orderTypeId = params.OrderTypeId
            Dim recalledOrderId = params.OrderId
            Dim customerDetailsId = params.CustomerDetailsId
            Dim deliveryZoneId = params.DeliveryZoneId
            Dim seatingChartId = params.SeatingChartID
            Dim guestCount = params.GuestCount
            Dim recallIsReorder = params.IsReorder
            Dim taxExempt = params.TaxExemptCustomer
            Dim loyaltyCardId = params.LoyaltyCardId
            loyaltyCardTrack = params.LoyaltyCardTrack
            Dim storeId = params.StoreId

            ' From here on params is Nothing, so any later use of it would throw a
            ' NullReferenceException.
            params = Nothing

            GetDiscountsAll()

            ' All five guest check lists are replaced with empty collections so lines from the
            ' previous order cannot carry over; they go with CurrentOrderInfo and the
            ' SplitByItem2..5 tickets cleared below.
            GuestCheckList = New ObservableCollection(Of GuestCheck)
            GuestCheckList2 = New ObservableCollection(Of GuestCheck)
            GuestCheckList3 = New ObservableCollection(Of GuestCheck)
            GuestCheckList4 = New ObservableCollection(Of GuestCheck)
            GuestCheckList5 = New ObservableCollection(Of GuestCheck)

            ' The selected item's guid is set to the marker text "neworder" rather than to a real
            ' item guid.
            SelectedOrderItem.OrderItemGuid = "neworder"
            If CurrentOrderInfo IsNot Nothing Then CurrentOrderInfo = Nothing
            If SplitByItem2OrderInfo IsNot Nothing Then SplitByItem2OrderInfo = Nothing
            If SplitByItem3OrderInfo IsNot Nothing Then SplitByItem3OrderInfo = Nothing
            If SplitByItem4OrderInfo IsNot Nothing Then SplitByItem4OrderInfo = Nothing
            If SplitByItem5OrderInfo IsNot Nothing Then SplitByItem5OrderInfo = Nothing

            HideAllPrompts()

            BDGuestCheckColumn = 1
            BDGuestCheckColumnSpan = 6

            EventPricingText = String.Empty
            LoyaltyCardText = String.Empty

            ' The new ticket takes its values from the arguments. OrderIdText shows the id for a
            ' recall, for example 1042 gives "1042", while 0 gives TT_NEWORDER.
            CurrentOrderInfo = New Ticket()
            With CurrentOrderInfo
                .OrderType = New OrderType()
                .TimeDateStamp = Now
                .UserId = CurrentUser.UserId
                .OrderTypeId = orderTypeId
                .OrderId = recalledOrderId
                .OrderIdText = If(recalledOrderId > 0, recalledOrderId.ToString(), TT_NEWORDER)
                .CustomerDetailsId = customerDetailsId
                .SeatingChartId = seatingChartId
                .Guests = guestCount
                .GratuityTypeID = 0
                .LoyaltyCard.LoyaltyCardId = loyaltyCardId
                .LoyaltyCard.TrackData = loyaltyCardTrack
                .LoyaltyBonusAmount = 0
                .CustomerName = String.Empty
                .AddEditNameButtonText = TT_ADDNAME
                .StoreId = storeId
                .GratuityAmount = 0
                .DeliveryZoneId = deliveryZoneId
                .TerminalId = MiscUtilities.GetPosStationId()

                ' Awaited after LoyaltyCardId and TrackData are set on the ticket, so
                ' SetLoyaltyCard works from the card passed in the arguments.
                Await SetLoyaltyCard()

            End With

            SetDelayOrderDateTime(False, Now)
            DiscountsCurrentList = New ObservableCollection(Of Discount)

            ' An id above zero takes the recall path; zero or a negative id is treated as a new
            ' order.
            If recalledOrderId > 0 Then
                Await RecallOrder(recalledOrderId, recallIsReorder)
            Else
                ' Starts the Guest's Selection dialog for those order types that have the ShowGuestSelect option
                Dim guestSelectOrderType = If(Dataservice.OrderTypes.Where(Function(ot) ot.OrderTypeId = CurrentOrderInfo.OrderTypeId).FirstOrDefault(), Dataservice.OrderTypes.FirstOrDefault())
                ' The lookup falls back to the first order type when none matches, for example
                ' OrderTypeId 0, so the guest popup can still show for an unmatched id.
                If guestSelectOrderType IsNot Nothing AndAlso guestSelectOrderType.ShowGuestSelect = True Then
                    DisplayGuestsPopup = True
                End If
            End If

            ' apply automatic discounts at time of order start
            Await LoadAutomaticDiscounts(recalledOrderId > 0)

            ' For a recall, the discounts are fetched again after LoadAutomaticDiscounts, and
            ' totals are computed against the recalled guest checks.
            If recalledOrderId > 0 Then
                ' get a fresh list - recall will have populated the list
                Await RecallOrderGetDiscounts(recalledOrderId)
                ' The tax exempt value from the arguments is replaced by the recalled ticket's own
                ' value, so TaxExemptCustomer only takes effect for new orders.
                taxExempt = CurrentOrderInfo.TaxExempt
                GetTotals(CurrentOrderInfo, GuestCheckList)
            End If

            ' Transfer is enabled only when the user's permission allows it and the ticket has an
            ' id above zero. The non-short-circuit And evaluates both sides.
            TransferButtonEnabled = CurrentUser.CurrentPermission.AllowTicketTransfer And CurrentOrderInfo.OrderId > 0

            With CurrentOrderInfo
                ' This replaces the empty OrderType set when the ticket was created, using the
                ' same fallback to the first order type.
                .OrderType = If(Dataservice.OrderTypes.Where(Function(ot) ot.OrderTypeId = CurrentOrderInfo.OrderTypeId).FirstOrDefault(), Dataservice.OrderTypes.FirstOrDefault())

                .TaxExemptNumeric = If(CurrentOrderInfo.TaxExempt, 1, 0)
                .Customer = New Customer()

                ' For new orders the argument values are applied again, and the guest count is at
                ' least 1, for example guestCount 0 gives 1 guest.
                If recalledOrderId = 0 Then
                    .SeatingChartId = seatingChartId
                    .CustomerDetailsId = customerDetailsId
                    .DeliveryChargeText = String.Empty
                    .DeliveryChargeVisible = 0
                    .DeliveryZoneId = deliveryZoneId
                    .Guests = If(guestCount > 0, guestCount, 1)
                    .CurrentGuestId = 1
                End If

                ' get table assignment for new and existing orders
                If .SeatingChartId > 0 Then
                    ' Every seating detail is scanned. If several match the chart id, the last
                    ' match's caption wins, giving a header such as TT_TABLE & " 12".
                    For Each seatingChartDetail In Dataservice.SeatingChartDetails
                        If seatingChartDetail.SeatingChartId = .SeatingChartId Then
                            .OrderHeaderText = TT_TABLE & " " & seatingChartDetail.TableCaption.Trim()
                            .SeatingChartText = seatingChartDetail.TableCaption.Trim()
                        End If
                    Next
                Else
                    .SeatingChartText = String.Empty
                End If

                ' Runs after the table text is set. A non-empty customer name later overrides the
                ' header text.
                Await UpdateOrderHeaderText()

                ' This branch checks the ticket's OrderId rather than recalledOrderId, so it
                ' depends on the id RecallOrder left on the ticket.
                If .OrderId = 0 Then ' New order

                    ' An order type id of 0 becomes 1.
                    .OrderTypeId = If(.OrderTypeId = 0, 1, .OrderTypeId)

                    ' If no order type matches, FirstOrDefault yields Nothing, and the text is
                    ' just TT_NEW and TT_ORDER separated by spaces.
                    .OrderTypeText = TT_NEW & " " &
                                        (From orderTypeEntry In Dataservice.OrderTypes Where orderTypeEntry.OrderTypeId = .OrderTypeId Select orderTypeEntry.OrderType1).FirstOrDefault() & " " & TT_ORDER

                    .OrderTypeTextLCDDisplay = (From orderTypeEntry In Dataservice.OrderTypes Where orderTypeEntry.OrderTypeId = .OrderTypeId Select orderTypeEntry.OrderType1).FirstOrDefault() & " " & TT_ORDER

                    ' Initialize the CurrentOrderInfo model's properties
                    .OrderId = 0
                    .UserId = CurrentUser.UserId
                    .TaxExempt = 0
                    .Discount = 0
                    .GratuityAmount = 0
                    .BarTabId = 0
                    .Notes = String.Empty
                    .DeliveryStatus = 0
                    .DrawerId = 1
                    .DrawerReset = 0
                    .Archived = 0
                    .CheckIn = 0
                    .RefundId = 0
                    .BarTaxInc1 = 0
                    .BarTaxInc2 = 0
                    .BarTaxInc3 = 0
                    .DelayOrder = False
                    .DelayOrderDateTime = Now
                    .OrderStarted = Now
                Else

                    ' Recalled orders show the type name, TT_ORDER and the order number, and the
                    ' LCD text is the same.
                    .OrderTypeText = (From orderTypeEntry In Dataservice.OrderTypes Where orderTypeEntry.OrderTypeId = .OrderTypeId Select orderTypeEntry.OrderType1).FirstOrDefault() & " " & TT_ORDER & " " & .OrderId
                    .OrderTypeTextLCDDisplay = .OrderTypeText
                End If

                ' The icon path data is chosen by order type id.
                .OrderTypeIconData = XamlPathConstants.XamlPathOrderTypeIcon(.OrderTypeId)

                ' When UberEatsOrderId is non-empty, the order type icon is replaced with fixed
                ' path geometry.
                If .UberEatsOrderId IsNot Nothing AndAlso Len(.UberEatsOrderId) > 0 Then
                    .OrderTypeIconData = "M0 2.8645v4.9972c0 1.8834 1.3315 3.1297 3.0835 3.1297a2.9652 2.9652 0 0 0 2.1502-.876v.7425H6.445V2.8645H5.223v4.9339c0 1.2642-.8696 2.1198-1.9954 2.122-1.1386-.0023-1.997-.834-1.997-2.122V2.8645zm7.3625 0v7.9934h1.163v-.7318a2.9915 2.9915 0 0 0 2.1177.876c1.714.048 3.1295-1.3283 3.1295-3.0429s-1.4155-3.091-3.1295-3.0429a2.9674 2.9674 0 0 0-2.107.876V2.8645zm9.8857 2.0561c-1.6752-.0074-3.0369 1.3492-3.0356 3.0245 0 1.7366 1.3732 3.0373 3.1537 3.0373a3.123 3.123 0 0 0 2.5578-1.2438l-.8495-.6177a2.0498 2.0498 0 0 1-1.7083.8585c-.9763.0126-1.8147-.6915-1.971-1.6553h4.818v-.379c0-1.734-1.254-3.0238-2.9638-3.0245zm6.1632.0667a1.5943 1.5943 0 0 0-1.376.7657v-.7186h-1.163v5.8235h1.1741V7.5465c0-.9023.5581-1.4847 1.3268-1.4847h.4949V4.9886c-.1576.0013-.3186-.0009-.4568-.0013zm-6.2034.944a1.844 1.844 0 0 1 1.8337 1.486H15.424a1.844 1.844 0 0 1 1.784-1.486zm-6.6589.0056c1.1223-.0084 2.0365.8992 2.0364 2.0215-.0026 1.1203-.914 2.0258-2.0343 2.021a2.0151 2.0151 0 0 1-1.4159-.5987A2.0152 2.0152 0 0 1 8.55 7.9592a2.0152 2.0152 0 0 1 .5838-1.422 2.0152 2.0152 0 0 1 1.4153-.6003zM0 12.9864v7.9716h5.7222v-1.3666H1.5458v-1.971h4.0647v-1.314H1.5458v-1.9556h4.1764v-1.3644zm14.5608.4097v1.6861h-1.1519v1.338h1.1545v3.143c0 .7927.5712 1.4209 1.6005 1.4209h1.6425L17.8 19.646h-1.1412c-.3482 0-.5714-.1509-.5714-.464v-2.7683H17.8v-1.3316h-1.7062v-1.686zm-5.2974 1.5275c-1.7348-.0103-3.141 1.4035-3.1214 3.1382.0196 1.7346 1.4575 3.1163 3.1915 3.0668a2.9915 2.9915 0 0 0 1.912-.6655v.532h1.5175v-5.9129h-1.509v.5257a3.0047 3.0047 0 0 0-1.9205-.6835c-.0244-.0007-.0492-.0006-.0701-.0008zm11.771.0077c-1.5855 0-2.7002.6437-2.7002 1.8854 0 .8607.6132 1.4213 1.936 1.695l1.4478.3286c.5694.1095.7224.2585.7224.4906 0 .3701-.438.6022-1.1279.6022-.876 0-1.3774-.1907-1.5723-.8477h-1.533c.219 1.2307 1.1563 2.05 3.0484 2.05h.0022c1.752 0 2.7422-.819 2.7422-1.9534 0-.8059-.5847-1.4084-1.8089-1.6668l-1.2943-.2605c-.7511-.1358-.988-.2738-.988-.5454 0-.357.3616-.5757 1.0295-.5757.7227 0 1.2527.1925 1.406.8473h1.5175c-.0854-1.2286-.9899-2.0497-2.8273-2.0497zM9.467 16.1815c1.0092.0096 1.8188.8369 1.8067 1.8461.0014 1.0046-.8198 1.816-1.8243 1.8025-1.0075-.0048-1.8203-.8256-1.8155-1.833.0048-1.0076.8255-1.8204 1.833-1.8156z"
                End If


                .CurrentGuestId = 1
                .UserNameFirstLastInitial = CurrentUser.NameFirstLastInitial
                .EditCustomerButtonText = TT_EDITCUSTOMER

                ' The seating change button needs both a table and an order type with ShowRooms;
                ' the non-short-circuit And evaluates both sides.
                .ChangeSeatingChartButtonEnabled = (.SeatingChartId > 0) And .OrderType.ShowRooms

                ' The guest count change control is shown only for new orders whose type has
                ' ShowGuestSelect.
                If recalledOrderId = 0 Then
                    If .OrderType.ShowGuestSelect = True Then
                        GuestCountChangeText = String.Empty
                        GuestCountChangeVisible = True
                    End If
                End If

                LoyaltyCardVisible = .OrderType.LoyaltyCardPrompt
                RewardsCardVisible = .OrderType.RewardsPrompt

                ' The quantity add buttons are disabled whenever the ticket has a non-zero
                ' BarTabId.
                QuantityAddButtonsEnabled = .BarTabId = 0
            End With

            ' need to restore this for menu changes during modifiers
            If menuCategoryTimersInUse Then
                ' The menu categories are refreshed only when category timers are in use.
                GetMenuCategoriesVisible()
            End If

            ' set the guests label and select first guest
            SetCurrentGuestsText()

            ' set the Tax Exempt Status button state: OrdEnt_SetOrderTaxExemptStatus_Statechanges
            SetOrderTaxExemptStatus(taxExempt)   ' pass in the value for a recalled order

            ' set the Scratch Pad text which is the Order Header Text
            GetTotals(CurrentOrderInfo, GuestCheckList)

            ' A non-empty customer name replaces the header text set from the table caption or by
            ' UpdateOrderHeaderText.
            If Len(CurrentOrderInfo.CustomerName) > 0 Then
                CurrentOrderInfo.OrderHeaderText = CurrentOrderInfo.CustomerName
            End If

            ' The print button state comes from AutoPrintReceipt, and its caption follows it:
            ' TT_PRINT when true, TT_NORECEIPT when false.
            PrintReceiptButtonValue = AutoPrintReceipt()
            PrintReceiptButtonText = If(PrintReceiptButtonValue, TT_PRINT, TT_NORECEIPT)

            SearchQuery = ""

            'Message to the Order List to hide the 3 center screens, Order Entry, Order Submitted, Credit Card
            WeakReferenceMessenger.Default.Send(New OrdersListHideCenterScreensMessage())

        Catch ex As Exception
            ' The exception is logged and not rethrown, so awaiting callers see a normal
            ' completion. The hide message is sent here too, so the center screens are hidden on
            ' both paths.
            WriteErrorLog(ex, "StartOrder")
            WeakReferenceMessenger.Default.Send(New OrdersListHideCenterScreensMessage())
        End Try

    End Function

End Class
End Namespace
