' Handles restarting an order, refreshing its header text, switching its order type, and comping
' or un-comping the selected item, all by changing the shared CurrentOrderInfo in place. StartOver
' either hands an order type that needs more details back to the main window and hides order
' entry, or starts a blank order directly. ChangeOrderType rewrites the type-dependent fields,
' raises a change notice, may prompt for a customer name or a table, and then recalculates totals.
' The comp handlers restamp the item and its modifiers, recalculate totals and reload the current
' menu category. Every method logs exceptions rather than rethrowing them.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Select Order Type"
        Private Async Function StartOver(Optional suppressCustomerNamePrompt As Boolean = False) As Task
            Try
                Dim ot = CurrentOrderInfo.OrderType
                ' If any one of these five flags is True, the main window collects those details
                ' first; only a type with all five False starts an order here.
                If ot.ShowPhoneNumber = True OrElse ot.ShowCustomerInfo = True OrElse ot.ShowDeliveryZones = True OrElse ot.ShowRooms = True OrElse ot.ShowGuestSelect = True Then
                    Await ServiceReferences.MainWindowRef.OrderTypeSelected(CurrentOrderInfo.OrderType)
                    HideOrderEntry()
                Else
                    ' A fresh order uses no existing order, customer, delivery zone or seating
                    ' chart, and one guest.
                    Dim args As New StartOrderArgs With {
                    .OrderTypeId = ot.OrderTypeId,
                    .OrderId = 0,
                    .CustomerDetailsId = 0,
                    .DeliveryZoneId = 0,
                    .SeatingChartID = 0,
                    .GuestCount = 1,
                    .IsReorder = False,
                    .TaxExemptCustomer = False,
                    .LoyaltyCardId = 0
                }

                    ' The caller's suppressCustomerNamePrompt flag is passed on unchanged.
                    Await StartOrder(args, suppressCustomerNamePrompt)

                End If
                ot = Nothing

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function UpdateOrderHeaderText() As Task
            Try

                Dim order = CurrentOrderInfo
                ' The header is chosen in priority order: a linked customer record, then a bar
                ' tab, then a typed customer name, then the server's name.
                If order.CustomerDetailsId > 0 Then
                    Dim c As Customer = Await Dataservice.GetCustomer(order.CustomerDetailsId, False)
                    ' When the lookup returns Nothing, the header text keeps its previous value.
                    If c IsNot Nothing Then
                        order.Customer = c
                        order.OrderHeaderText = $"{order.Customer.FirstName} {order.Customer.LastName} {Trim(order.Customer.PhoneNumberFormatted)}"
                    End If

                    ' Order type 3 with a zone turns the delivery charge on; this method never
                    ' turns it off.
                    If order.OrderTypeId = 3 AndAlso order.DeliveryZoneId > 0 Then
                        order.DeliveryChargeVisible = 1

                    End If
                ElseIf order.BarTabId > 0 Then
                    ' Gives the tab amount as currency, then the tab label, then the tab holder's
                    ' name.
                    order.OrderHeaderText = $"{FormatCurrency(order.BarTab.Amount)} {TT_TAB} {order.BarTab.CustomerName}"
                Else
                    ' Len of Nothing is 0, so a missing name falls through to the server header.
                    If Len(order.CustomerName) > 0 Then
                        order.OrderHeaderText = order.CustomerName
                    Else
                        order.OrderHeaderText = $"{TT_SERVER} {CurrentUser.NameFirstLastInitial}"
                    End If
                End If
                order = Nothing
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

#End Region

        Private Async Function ChangeOrderType(orderTypeId As Integer) As Task
            Try
                ' An unknown id sets OrderType to Nothing, so the later reads of its properties
                ' throw, and the Catch logs the exception.
                Dim ordertype = Dataservice.OrderTypes.FirstOrDefault(Function(x) x.OrderTypeId = orderTypeId)
                With CurrentOrderInfo
                    .OrderType = ordertype
                    .OrderTypeId = orderTypeId
                    .OrderTypeIconData = PosExtensions.Utilities.XamlPathConstants.XamlPathOrderTypeIcon(CurrentOrderInfo.OrderTypeId)
                    ' An unsaved order (OrderId 0) reads as the new label, the type name and the
                    ' order label; a saved order 57 reads as the type name, the order label and
                    ' 57, and the LCD reuses that text.
                    If .OrderId = 0 Then
                        .OrderTypeText = TT_NEW & " " & GetOrderTypeName(.OrderTypeId) & " " & TT_ORDER
                        .OrderTypeTextLCDDisplay = GetOrderTypeName(.OrderTypeId).ToString() & " " & TT_ORDER
                    Else
                        .OrderTypeText = $"{GetOrderTypeName(CurrentOrderInfo.OrderTypeId)} {TT_ORDER} {.OrderId}"
                        .OrderTypeTextLCDDisplay = .OrderTypeText
                    End If
                    ' Only type 3 with a zone shows the charge: type 3 with zone 0, or any other
                    ' type, gives 0.
                    If .OrderTypeId = 3 Then
                        If .DeliveryZoneId > 0 Then
                            .DeliveryChargeVisible = 1
                        Else
                            .DeliveryChargeVisible = 0
                        End If
                    Else
                        .DeliveryChargeVisible = 0

                    End If
                End With

                ' The notice is raised after the With block so that bindings see every updated
                ' field together.
                OnPropertyChanged("CurrentOrderInfo")

                If Len(CurrentOrderInfo.CustomerName) > 0 Then
                    CurrentOrderInfo.OrderHeaderText = CurrentOrderInfo.CustomerName
                End If

                Dim customerNamePrompt = CurrentOrderInfo.OrderType.QSCustomerNamePrompt
                ' QSCustomerNamePrompt is a nullable Boolean, and the keyboard appears only when
                ' it is True and the name is empty; Nothing passes this outer test but fails the
                ' inner one.
                If customerNamePrompt = True OrElse customerNamePrompt Is Nothing Then
                    If Len(CurrentOrderInfo.CustomerName) = 0 AndAlso customerNamePrompt IsNot Nothing Then
                        ShowKeyboard(eOnScreenKeyboardType.CustomerNamePrompt, "ENTER THE CUSTOMER NAME", 20, "", "", LastOrderIdSubmitted, PrintReceiptButtonValue)
                    End If
                End If

                ' Table selection is awaited before container and deposit charges and totals are
                ' worked out.
                If CurrentOrderInfo.OrderType.ShowRooms = True Then
                    Await ChangeTable()

                End If
                Me.AddRemoveContainerChargeBottleDeposit()

                ' Totals are recomputed after the charges are added or removed, so they include
                ' them.
                GetTotals(CurrentOrderInfo, GuestCheckList)
                OrderTypesVisible = False
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function


        Private Async Function CompItemClicked() As Task
            Try
                ' The comp applies to the item and to each of its modifiers, and each is stamped
                ' with the current user's id.
                SelectedOrderItem.ItemStatusID = eItemStatusID.CompItem
                SelectedOrderItem.CompUserId = CurrentUser.UserId
                For Each m In SelectedOrderItem.Modifiers
                    m.ItemStatusID = eItemStatusID.CompItem
                    m.CompUserId = CurrentUser.UserId
                Next
                GetTotals(CurrentOrderInfo, GuestCheckList)

                QuantityVisible = False
                ' The item is tagged "neworder" before the current category is reloaded.
                SelectedOrderItem.OrderItemGuid = "neworder"
                Await MenuCategorySelected(SelectedMenuCategoryId)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function UndoCompItemClicked() As Task
            Try

                ' An item with no ticket detail yet (id 0) goes back to NewItem; an item already
                ' on a ticket becomes RecallItem, and its modifiers copy that status.
                If SelectedOrderItem.TicketDetailsId = 0 Then
                    SelectedOrderItem.ItemStatusID = eItemStatusID.NewItem
                Else
                    SelectedOrderItem.ItemStatusID = eItemStatusID.RecallItem
                End If

                For Each m In SelectedOrderItem.Modifiers
                    m.ItemStatusID = SelectedOrderItem.ItemStatusID
                Next

                GetTotals(CurrentOrderInfo, GuestCheckList)
                QuantityVisible = False

                SelectedOrderItem.OrderItemGuid = "neworder"
                Await MenuCategorySelected(SelectedMenuCategoryId)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function


    End Class

End Namespace
