' Holds the order-entry screen's work for splitting an order into per-guest orders, searching
' customers and attaching one to the order, re-adding an item after a bar tab limit override, and
' building the list of orders that can be combined. Every method reads and writes shared
' view-model state, chiefly CurrentOrderInfo, CurrentUser, HttpClient and Dataservice. Each
' catches any exception and only logs it, so a failure part-way leaves whatever state was already
' changed. The bar tab override method depends on an item type and id stored in fields before it
' runs.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.Linq
Imports HttpClientAPI
Imports Syncfusion.SfPopupLayout.XForms
Imports PosExtensions
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Split By Guest"

        ''' <summary>
        ''' Splits the order into one order per guest: each guest check is sent as a new order of
        ''' its own with its totals (the data service moves the guest's lines to it and voids the
        ''' original), each new order gets its receipt when the print toggle is on, and the tablet
        ''' shows the split's status and returns to the main page.
        ''' </summary>
        Public Async Function SplitByGuest() As Task
            Try
                ' The split panel is hidden first, so it stays closed even when the split later
                ' fails.
                SplitByGuestVisible = False
                Dim orders As New List(Of SubmitOrderDTO)
                ' Only guests with at least one item get an order, so three guests with one of
                ' them empty yield two orders.
                For Each guestCheck In GuestCheckList.Where(Function(x) x.OrderItems.Count > 0).ToList
                    Dim guestChecks As New System.Collections.ObjectModel.ObservableCollection(Of GuestCheck) From {guestCheck}
                    ' A JSON round-trip makes a deep copy of the current ticket, so changing
                    ' guestOrder leaves CurrentOrderInfo untouched.
                    Dim guestOrder = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Ticket)(Newtonsoft.Json.JsonConvert.SerializeObject(CurrentOrderInfo))
                    ' OrderId 0 marks the copy as a new order, and Guests is 1 because it carries
                    ' a single guest.
                    guestOrder.OrderId = 0 : guestOrder.Guests = 1 : guestOrder.SplitUserId = CurrentUser.UserId
                    ' GetTotalFix and SaveOrderDTO receive a one-element collection holding only
                    ' this guest's check.
                    GetTotalFix(guestOrder, guestChecks)
                    Dim dto = Await SaveOrderDTO(guestOrder, guestChecks)
                    ' OriginalOrderId links each new order to its source; GetValueOrDefault gives
                    ' 0 when the current order has no id.
                    dto.OriginalOrderId = CurrentOrderInfo.OrderId.GetValueOrDefault : dto.GuestId = guestCheck.GuestID : dto.UserId = CurrentUser.UserId
                    orders.Add(dto)
                Next
                ' All guest orders go in one request; a Nothing reply ends the method with no
                ' receipts, message or navigation.
                Dim orderIds = Await HttpClient.SplitByGuest(orders)
                If orderIds Is Nothing Then Return
                For Each orderId In orderIds
                    ' After the loop this holds the last id in the returned list.
                    LastOrderIdSubmitted = orderId
                    If PrintReceiptButtonValue Then Await PrintCustomerReceipt(orderId, False, False, False, False, False, "", False)
                    ' Runs for every new order whether or not a receipt was printed.
                    Await Dataservice.SaveSevenShiftsReceipt(orderId, VatTax)
                Next
                ' The success message and return to the main page are reached only when no step
                ' above threw, since the catch only logs.
                WeakReferenceMessenger.Default.Send(New LormeTia.StandardMessages.XamarinSnackBarMessage With {.Text = $"{TT_SPLIT} {TT_ORDER} {TT_STATUS}: {TT_OK}", .TextColor = "white", .BackgroundColor = "darkgreen"})
                WeakReferenceMessenger.Default.Send(New LormeTia.StandardMessages.XamarinPopToRootMessage)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(SplitByGuest))
            End Try
        End Function
        Private Async Function FilterCustomerSearchResults() As Task

            Try
                Dim resultsList As List(Of CustomerSearchResult) = New List(Of CustomerSearchResult)

                ' The no-customer entry with id 0 is always listed first, so the user can clear
                ' the assignment even when nothing matches.
                resultsList.Add(New CustomerSearchResult With
                                  {
                                      .CustomerDetailsId = 0,
                                      .FullNameText = TT_NOCUSTOMERASSIGNED
                                  })

                ' The trimmed query must exceed two characters: "ab " trims to length 2, so no
                ' server search runs and only the placeholder is shown.
                If Len(Trim(CustomerSearchQuery)) > 2 Then

                    Dim tempResults As IEnumerable(Of CustomerSearchResult) =
                       Await HttpClient.GetCustomersListSearchResultsByNameAndPhone(Trim(CustomerSearchQuery))


                    For Each item In tempResults
                        resultsList.Add(item)
                    Next

                End If

                ' The queue keeps list order, placeholder first; SearchResults is cleared at the
                ' same time.
                Me.CustomerSearchResults = New ConcurrentQueue(Of CustomerSearchResult)(resultsList)
                Me.SearchResults = Nothing


            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex,
                    "FilterCustomerSearchResults",
                    "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.CustomerSelect.vb", 43)
            End Try

        End Function
        Private Async Function XamarinCustomerSelected(customerDetailsId As Integer) As Task
            Try
                ' The details id is set before the lookups, so if either lookup throws it stays
                ' set while Customer keeps its old value.
                Me.CurrentOrderInfo.CustomerDetailsId = customerDetailsId
                Dim customerId As Integer = Await HttpClient.CustomerIdFromCustomerDetailsId(customerDetailsId)

                Dim selectedCustomer As Customer =
                    Await HttpClient.GetCustomer(customerId, False, False, "", "", "", 0)

                Me.CurrentOrderInfo.Customer = selectedCustomer
                ' Clearing the query after a pick resets the search box.
                CustomerSearchQuery = String.Empty
                Await UpdateOrderHeaderText()

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex,
                                                       "XamarinCustomerSelected",
                                                       "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.CustomerSelect.vb", 56)
            End Try

        End Function
        Private Async Function BarTabLimitOverrideAddItem() As Task
            Try
                ' The override flag is held true only across the single add call below.
                barTabLimitOverrideAllowed = True

                ' An item type not listed here adds nothing, yet the over-limit panel is still
                ' hidden.
                Select Case barTabLimitOverrideItemType

                    Case Enums.eItemTypeId.BarMenuItem

                        Await AddBarMenuItem(barTabLimitOverrideItemId)

                    Case Enums.eItemTypeId.BarMenuModifier

                        Await AddRegularMenuModifier(barTabLimitOverrideItemId)

                    Case Enums.eItemTypeId.RegularMenuItem


                        Await AddRegularMenuItemAsync(barTabLimitOverrideItemId, False, False)


                    Case Enums.eItemTypeId.BarModifier

                        Await AddBarModifier(barTabLimitOverrideItemId)

                End Select

                BarTabOverLimitVisible = False

                barTabLimitOverrideAllowed = False
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex,
                                                       "BarTabLimitOverrideAddItem",
                                                       "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.BarMenu.vb", 825)
            End Try
        End Function


#End Region


        Public Async Function GetCombineOrdersList() As Task
            Try
                Dim ordersList As List(Of Ticket) = New List(Of Ticket)

                ' The current order id, the user's cross-edit permission and the user id are all
                ' passed with the request.
                Dim tickets As IEnumerable(Of Ticket) =
                    Await HttpClient.CombineOrdersList(CurrentOrderInfo.OrderId, CurrentUser.CurrentPermission.AllowCrossEdit, CurrentUser.UserId)

                For Each ticket In tickets

                    ' Seated orders show their table caption; if several details match the last
                    ' wins, and if none match the header is left as returned.
                    If ticket.SeatingChartId > 0 Then

                        For Each seatingChartDetail As SeatingChartDetail In Dataservice.SeatingChartDetails

                            If seatingChartDetail.SeatingChartId = CType(ticket.SeatingChartId, Integer) Then
                                ticket.OrderHeaderText = TT_TABLE & " " & Trim(seatingChartDetail.TableCaption)
                            End If

                        Next

                    Else

                        ' A user id with no match in Dataservice.Users gives the text "server name
                        ' error".
                        ticket.OrderHeaderText = TT_SERVER & " " &
                                   Dataservice.Users.Where(Function(x) x.UserId = ticket.UserId).Select(Function(x) x.FullNameFirstLast).DefaultIfEmpty("server name error").
                                       FirstOrDefault()

                    End If


                    ticket.OrderTypeText = GetOrderTypeName(CInt(ticket.OrderTypeId)) & " " & ticket.OrderId


                    ticket.OrderTypeTextLCDDisplay = ticket.OrderTypeText

                    ticket.OrderTypeIconData = XamlPathConstants.XamlPathOrderTypeIcon(CInt(ticket.OrderTypeId))

                    ' Example: subtotal 20, delivery 3, surcharge 1, gratuity 2 and discount 4
                    ' give 22. The three taxes are added only when VatTax is false.
                    ticket.OrderTotal = CDbl(ticket.Subtotal) + CDbl(ticket.DeliveryCharge) + CDbl(ticket.SurchargeAmount) + CDbl(ticket.GratuityAmount) - CDbl(ticket.Discount)

                    If Not VatTax Then

                        ticket.OrderTotal += CDbl(ticket.Tax1) + CDbl(ticket.Tax2) + CDbl(ticket.Tax3)

                    End If

                    ordersList.Add(ticket)

                Next

                ' A new list is assigned rather than the working list being kept, so the property
                ' holds a fresh reference.
                Me.CombineOrdersList = New List(Of Ticket)(ordersList)


            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetCombineOrdersList", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Combine.vb", 50)
            End Try
        End Function


    End Class
End Namespace
