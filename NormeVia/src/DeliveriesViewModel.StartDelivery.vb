' Sends the selected open deliveries out with the chosen driver. Each selected order is saved as a
' new delivery, gets a status update if it is a call-center order, and is added to a text trip
' ticket. When the map interface setting is 1, each order is also added to a map route list. The
' header's count and total are worked out from every selected order before any save is tried.
' After the loop the ticket is printed if that is enabled, receipts are reprinted, and then either
' the route is built and the map shown, or the screen starts over.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers
Imports Xamarin.Essentials

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Errors are caught and logged, not thrown, so callers always get a finished task.
    ''' </summary>
    Private Async Function StartDelivery() As Task

        Try

            Dim n As Integer = 0
            Dim underBar As String = ""
            Dim subtotal As Double = 0.00
            Dim item As OpenDelivery
            Dim odHeader As String = ""
            Dim strTripTicket As String = ""

            ' Both lists are cleared so they hold only the orders sent in this run.
            GoogleMapsList.Clear()
            Dim mapsAddressInfo As GoogleMapsAddressInfo

            OrdersToPrint.Clear()

            ' For example, three selected orders due 10.00, 5.50 and 0.00 give n = 3 and subtotal
            ' = 15.50.
            n = OpenDeliveries.Where(Function(d) d.ButtonIsSelected).Count
            subtotal = OpenDeliveries.Where(Function(d) d.ButtonIsSelected).Select(Function(o) o.BalanceDue).Sum
            ' Each header line is centered to a width of 40 characters.
            odHeader &= MiniReportFormat.CenterLineRpt(_businessName & " " & Await Dataservice.GetLocalTranslation("TRIP TICKET", 99), 40) & vbCrLf
            odHeader &=
                MiniReportFormat.CenterLineRpt(
                    FormatDateTime(Now, DateFormat.ShortDate) & " " & Format(Now, "h:mm tt"), 40) & vbCrLf
            odHeader &= MiniReportFormat.CenterLineRpt(SelectedDriverName & " | " & n.ToString & " ORDERS | " &
                                                      FormatCurrency(subtotal), 40) & vbCr
            ' The header is kept apart from the order blocks, which are stored later without it.
            GoogleMapsTripTicketHeader = odHeader

            Dim ot As String
            For Each item In OpenDeliveries
                If item.ButtonIsSelected Then

                    ' The order is queued before it is saved, so the failure branch below has to
                    ' remove it again.
                    If _reprintCustomerReceiptsOnDeliveryOut Then
                        OrdersToPrint.Add(item.OrderId)
                    End If

                    ' The block is reset for each order, because the same text also becomes this
                    ' order's map details.
                    underBar = ""

                    ' A delivery that is not saved (the call answers False on any failure) is told
                    ' to the user and left off the reprints, the trip ticket and the map; it stays
                    ' open, to be sent again. The rest of the orders still go out.
                    If Not Await HttpClient.SaveNewDelivery(item.OrderId, SelectedDriverID, _deliveryTransferOrderToDriver) Then
                        OrdersToPrint.Remove(item.OrderId)
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                            .Message = "Order #" & item.OrderId & " was not sent out. Verify that the data service is online and try again.",
                            .MessageType = NotificationMessageType.Error,
                            .Title = "Delivery Not Saved"})
                        Continue For
                    End If

                    ' A failed status update is only logged, so the order still goes on the ticket
                    ' and the map.
                    Try

                        ' Only orders with a call-center ticket get a status update.
                        If item.CallCenterTicketId > 0 Then
                            Dim los As New OrderStatusUpdate
                            los.CallCenterTicketId = item.CallCenterTicketId
                            los.CustomerInfo = ""
                            los.DateTime = Now()
                            los.IsSynced = False
                            ' If no driver matches the selected ID, FirstOrDefault gives Nothing
                            ' and the note is just the prefix.
                            los.Note = TT_Driver & ": " & Drivers.Where(Function(d) d.UserInfo.UserId = SelectedDriverID).Select(Function(d) d.UserInfo.FullNameFirstLast).FirstOrDefault
                            los.OrderStatusId = LormeTia.Enums.CallCenterOrderStatus.DriverSentOut
                            los.PosOrderId = item.OrderId
                            los.StoreId = Dataservice.StoreId
                            los.UserName = ""

                            Await HttpClient.AddOrderStatusUpdate(los)

                        End If

                    Catch ex As Exception
                        ErrorLog.WriteErrorLog(ex)
                    End Try

                    ot = ""
                    ' A count of 1 or 0 gives "ITEM" and 2 or more gives "ITEMS".
                    ot = If(item.OrderItemCount > 1, "ITEMS", "ITEM")

                    underBar &= MiniReportFormat.DashedLineRpt() & vbCrLf
                    ' Each order line reads like "  #1234|6:05 PM|2 ITEMS|<amount> DUE", with the
                    ' amount in the current culture's currency format.
                    underBar &= "  #" & item.OrderId.ToString & "|" & Format(item.TimeDateStamp, "h:mm tt") & "|" &
                                item.OrderItemCount.ToString & " " & ot & "|" & FormatCurrency(item.BalanceDue) &
                                " DUE" & vbCrLf
                    ' The name is trimmed and cut to 20 characters, and the phone number is cut to
                    ' 12.
                    underBar &= "  " & Left(Trim(item.Customer.FullNameText), 20) & " " &
                                Left(item.Customer.PhoneNumberText, 12) &
                                vbCrLf

                    ' Whether a street is shown is decided by the CustomerDetails street, but the
                    ' text printed comes from the Customer record.
                    If Len(item.CustomerDetails.Street) > 0 Then
                        underBar &= "  " & Trim(item.Customer.StreetNumberAndAddress)
                    End If
                    If Len(item.CustomerDetails.City) > 0 Then
                        underBar &= "  " & item.CustomerDetails.City
                    End If
                    ' The address line is ended only if a street or a city was written.
                    If Len(item.CustomerDetails.Street) > 0 Or Len(item.CustomerDetails.City) > 0 Then
                        underBar &= vbCr
                    End If


                    If Len(item.Customer.AdditionalNotes) > 0 Then
                        underBar &= "  " & item.Customer.AdditionalNotes & vbCr
                    End If

                    strTripTicket &= underBar

                    ' The map uses the same setting value as the routing step below, so the list
                    ' fills only when a route will be built.
                    If Dataservice.DeliveryMapSettings.DeliveryMapInterface = 1 Then
                        mapsAddressInfo = New GoogleMapsAddressInfo
                        mapsAddressInfo.AddressNotes = item.Customer.AdditionalNotes
                        mapsAddressInfo.City = item.CustomerDetails.City
                        mapsAddressInfo.CustomerName = item.Customer.FullNameText
                        mapsAddressInfo.OrderDateTime = item.TimeDateStamp
                        mapsAddressInfo.OrderId = item.OrderId
                        mapsAddressInfo.OrderTotal = item.BalanceDue
                        mapsAddressInfo.Phone = item.Customer.PhoneNumberFormatted
                        mapsAddressInfo.PostalCode = item.CustomerDetails.PostalCode
                        mapsAddressInfo.AddressStreet = item.Customer.StreetNumberAndAddress
                        mapsAddressInfo.OrderDetails = underBar
                        mapsAddressInfo.Geocode = item.CustomerDetails.Geocode
                        GoogleMapsList.Add(mapsAddressInfo)
                    End If

                End If
            Next

            ' The map view gets the order blocks without the header, which it holds separately.
            GoogleMapsTripTicketText = strTripTicket

            strTripTicket = odHeader & strTripTicket

            ' The header is joined to the blocks only for the printed ticket.
            If DeliveryCheckoutPrintTripTicket Then
                MiniReportFormat.PrintMiniReport(strTripTicket, "delivery report")
            End If

            ' Only orders whose save succeeded are still in the queue, and they print after the
            ' trip ticket.
            If _reprintCustomerReceiptsOnDeliveryOut AndAlso OrdersToPrint.Count > 0 Then
                For Each order In OrdersToPrint
                    Await PrintCustomerReceipt(order, False, False, False, False, False, "", True)
                Next
            End If

            ' The route list is both broadcast to other listeners and passed directly to the map
            ' view model.
            If Dataservice.DeliveryMapSettings.DeliveryMapInterface = 1 Then
                Dim googleMapsMessage As New GoogleMapsMakeRouteMessage
                googleMapsMessage.GoogleMapsList = GoogleMapsList
                googleMapsMessage.DriverId = SelectedDriverID
                googleMapsMessage.Code = GetSelectedDeviceCode()
                WeakReferenceMessenger.Default.Send(googleMapsMessage)
                Await Ioc.Default.GetRequiredService(Of MapControlViewModel).GoogleMapsMakeRoute(SelectedDriverID,
                                                                                                 SelectedDriverName,
                                                                                                 GetSelectedDeviceCode(),
                                                                                                 GoogleMapsList)

                ' The map is shown before StartOver runs with False; without the map, StartOver
                ' runs with True.
                MapControlVisible = True

                Await StartOver(False)

            Else

                Await StartOver(True)

            End If

        Catch ex As Exception
            ' An exception here stops the remaining steps, but orders that were already saved stay
            ' saved.
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function


End Class
