' Loads the selected customer's past orders and fills in each order's display fields: server line,
' order type with id, icon and total. It also starts a reorder from a chosen past order and
' switches the main window to order entry.
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel

        Public Async Function GetOrderHistoryList() As Task

            Try
                Dim orders As IEnumerable(Of OrderWithDetails) = Await HttpClient.OrderHistory(SelectedCustomer.CustomerId, orderHistoryRecordLimit, itemNameLength)
                ' The list is assigned before the loop, so if an error occurs partway, the earlier
                ' orders stay filled in and later ones keep their server values.
                OrderHistoryList = New List(Of OrderWithDetails)(orders)

                'Add the server and order type
                For Each order As OrderWithDetails In OrderHistoryList
                    ' An order whose user id matches no known user shows "server" as the name.
                    order.Order.OrderHeaderText = TT_SERVER & " " & (From u As User In Dataservice.Users Where u.UserId = order.Order.UserId Select u.FullNameFirstLast).DefaultIfEmpty("server").FirstOrDefault()
                    ' An unknown order type shows "Order Type Error", and the order id is always
                    ' appended, for example "Order Type Error 1234".
                    order.Order.OrderTypeText = (From o As OrderType In Dataservice.OrderTypes Where o.OrderTypeId = order.Order.OrderTypeId Select o.OrderType1).DefaultIfEmpty("Order Type Error").FirstOrDefault() & " " & order.Order.OrderId
                    order.Order.OrderTypeIconData = PosExtensions.Utilities.XamlPathConstants.XamlPathOrderTypeIcon(order.Order.OrderTypeId.GetValueOrDefault)
                    ' Empty amounts count as zero. For example, subtotal 20, delivery 3, gratuity
                    ' 2 and discount 5 give 20.
                    order.Order.OrderTotal = order.Order.Subtotal.GetValueOrDefault + order.Order.DeliveryCharge.GetValueOrDefault + order.Order.SurchargeAmount.GetValueOrDefault + order.Order.GratuityAmount.GetValueOrDefault - order.Order.Discount.GetValueOrDefault
                    ' Taxes are added only when VatTax is False, so with tax 1.60 the example
                    ' total becomes 21.60.
                    If VatTax = False Then
                        order.Order.OrderTotal = order.Order.OrderTotal + (order.Order.Tax1.GetValueOrDefault + order.Order.Tax2.GetValueOrDefault + order.Order.Tax3.GetValueOrDefault)
                    End If
                Next
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        ''' <summary>
        ''' Starts a reorder from orderId using the view model's current OrderTypeId, with customer,
        ''' zone, seating, guest, loyalty and store fields cleared.
        ''' </summary>
        Private Async Function ReorderButtonClicked(orderId As Integer) As Task
            Try
                Dim args As New StartOrderArgs
                With args
                    .OrderTypeId = OrderTypeId
                    .OrderId = orderId
                    .CustomerDetailsId = 0
                    .DeliveryZoneId = 0
                    .SeatingChartID = 0
                    .GuestCount = 0
                    .IsReorder = True
                    .TaxExemptCustomer = False
                    .LoyaltyCardId = 0
                    .LoyaltyCardTrack = ""
                    .StoreId = ""
                End With

                ' This is awaited before the view switch, so if StartOrder throws, the catch skips
                ' the switch and the customer screen stays shown.
                Await ServiceReferences.OrderEntryRef.StartOrder(args, True)

                ServiceReferences.MainWindowRef.OrderEntryVisible = True
                ServiceReferences.MainWindowRef.CustomerInfoVisible = False
                ServiceReferences.MainWindowRef.CustomerInfoVisible = False
            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#Region "Public Methods"
#End Region
    End Class
End Namespace
