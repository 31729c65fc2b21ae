' Runs order-level actions for the order entry screen: reloading bar button lists after a button
' edit, comping and settling a whole order, preparing a saved order for splitting, attaching a
' customer, logging out and changing tables. Each action catches any exception, writes it to the
' error log and returns normally, so callers never see the failure. CompOrder and ShowSplitMethods
' share view-model state such as CurrentOrderInfo, GuestCheckList and LastOrderIdSubmitted.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

        ''' <summary>
        ''' Reloads only the list that matches EditButtonItemType. Any item type other than drink,
        ''' modifier or prep type does nothing.
        ''' </summary>
        Public Async Function ButtonSettingsUpdated() As Task
            Try
                If EditButtonItemType = eItemTypeId.Drink Then
                    Await GetBarMenu()
                ElseIf EditButtonItemType = eItemTypeId.Modifier Then
                    Await GetBarModifiers()
                ElseIf EditButtonItemType = eItemTypeId.PrepType Then
                    Await GetBarPrep()
                End If
            Catch ex As Exception
                WriteErrorLog(ex, "ButtonSettingsUpdated")
            End Try
        End Function
        ''' <summary>
        ''' Marks every item on every guest check as comped, along with its modifiers, and stamps
        ''' each one with the current user. It then submits the order and settles the ticket.
        ''' </summary>
        Public Async Function CompOrder() As Task
            Try
                For Each GCItem As GuestCheck In GuestCheckList
                    For Each item As TicketDetail In GCItem.OrderItems
                        item.ItemStatusID = eItemStatusID.CompItem
                        item.CompUserId = CurrentUser.UserId
                        For Each modItem In item.Modifiers
                            modItem.ItemStatusID = eItemStatusID.CompItem
                            modItem.CompUserId = CurrentUser.UserId
                        Next
                        ' Totals are recomputed after each item inside the loop. They are computed
                        ' once more after the loop, once the order-level comp user is set.
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        QuantityVisible = False
                        SelectedOrderItem.OrderItemGuid = "neworder"
                    Next
                Next
                CurrentOrderInfo.CompUserId = CurrentUser.UserId
                GetTotals(CurrentOrderInfo, GuestCheckList)
                ' Submission must come first, because the statements after it read
                ' LastOrderIdSubmitted as SubmitOrder leaves it.
                Await SubmitOrder(False, False, False, False)
                Dim updateString = "Update Tickets Set Settled = 1 Where TicketId = " & LastOrderIdSubmitted
                Await Dataservice.SqlExecute(updateString)
                ' The customer receipt is triggered before the delivery charge is zeroed.
                PosExtensions.Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(LastOrderIdSubmitted)
                Await Dataservice.SqlExecute("Update Tickets Set DeliveryCharge = 0 Where TicketId = " & LastOrderIdSubmitted)
            Catch ex As Exception
                WriteErrorLog(ex, "CompOrder")
            End Try
        End Function
        Public Async Function ShowSplitMethods(orderId As Integer) As Task
            Try
                ' Loads the existing order through StartOrder, with every other argument set to
                ' zero or false.
                Await StartOrder(New StartOrderArgs With {.OrderTypeId = 0, .OrderId = orderId, .CustomerDetailsId = 0, .DeliveryZoneId = 0, .SeatingChartID = 0, .GuestCount = 0, .IsReorder = False, .TaxExemptCustomer = False, .LoyaltyCardId = 0}, False)
                isSplitOrder = True
                ' Splitting by guest is offered only when the order has more than one guest. For
                ' example, a count of 2 gives True and a count of 1 gives False.
                SplitByGuestEnabled = Await HttpClient.GuestCountFromOrderId(orderId) > 1
                ' Records this order as the one later split steps act on.
                LastOrderIdSubmitted = orderId
                HideAllPrompts()
                SplitMethodVisible = True
            Catch ex As Exception
                WriteErrorLog(ex, "ShowSplitMethods")
            End Try
        End Function
        Public Async Function UpdateCustomerId(customerDetailsId As Integer, deliveryZoneId As Integer, taxExempt As Boolean) As Task
            Try
                With CurrentOrderInfo
                    .CustomerDetailsId = customerDetailsId
                    CurrentOrderInfo.Customer = Await Dataservice.GetCustomer(.CustomerDetailsId, False)
                    ' Trim removes the stray leading or trailing spaces left when the first name
                    ' or the phone number is blank.
                    .OrderHeaderText = Trim(CurrentOrderInfo.Customer.FirstName & " " & CurrentOrderInfo.Customer.LastName & " " & CurrentOrderInfo.Customer.PhoneNumberFormatted)
                    ' The delivery zone is stored only when OrderTypeId is 3. A zone of 0 stores 0
                    ' but leaves DeliveryChargeVisible as it was.
                    If .OrderTypeId = 3 Then
                        .DeliveryZoneId = deliveryZoneId
                        If deliveryZoneId > 0 Then
                            .DeliveryChargeVisible = 1
                        End If
                    End If
                End With
                SetOrderTaxExemptStatus(taxExempt)
                GetTotals(CurrentOrderInfo, GuestCheckList)
                ' Raises the change notice by hand so bindings on CurrentOrderInfo pick up the
                ' edited fields.
                OnPropertyChanged("CurrentOrderInfo")
            Catch ex As Exception
                WriteErrorLog(ex, "UpdateCustomerId")
            End Try
        End Function
        Private Async Function LogoutButtonClicked() As Task
            Try
                ' Hides order entry before showing the login view.
                ServiceReferences.MainWindowRef().OrderEntryVisible = False
                Await ServiceReferences.MainWindowRef().LoginShowHide(True)
            Catch ex As Exception
                WriteErrorLog(ex, "LogoutButtonClicked")
            End Try
        End Function
        Private Async Function ChangeTable() As Task
            Try
                ' Asks for the seating chart window to be lazily loaded before its reference is
                ' used on the next line.
                WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = StandardMessages.LazyLoadWindowType.OrderEntry_SeatingChart})
                Await ServiceReferences.SeatingChartXamarinRef().SetPermissionAndLoadRoom(1, True, SeatingChartCallingFunction.ChangeTable)
                ServiceReferences.MainWindowRef().SeatingChartVisible = True
                PushPage(XamarinPageType.SeatingChartView)
            Catch ex As Exception
                WriteErrorLog(ex, "ChangeTable")
            End Try
        End Function
    End Class
End Namespace
