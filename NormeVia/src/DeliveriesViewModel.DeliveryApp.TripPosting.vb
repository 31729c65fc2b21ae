' Builds a delivery trip from a set of point-of-sale orders and sends it as JSON to a delivery
' service, then tells the user the outcome through messenger notifications. PostTrip loads each
' order and its customer, turns them into order summaries, and attaches the driver, device code,
' map image, store id and card-processing settings. It then hands the finished Trip to
' PostTripTicket, which posts it, records the exchange through SaveDeliveryAppTransfer, and
' reports success or failure. Both methods catch their own exceptions and write them to ErrorLog,
' so callers never see a thrown error.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports MobileEntities.Models
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Drawing
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Threading.Tasks
Imports CommunityToolkit.Mvvm.Messaging

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Adds an order summary for each id in orderIds, in list order. The trip-level directions come
    ''' from tripTicket, while every order carries strDirections.
    ''' </summary>
    Public Async Function PostTrip(result As GoogleDirectionsResult, strDirections As String, mapImage As Bitmap, tripTicket As String, orderIds As List(Of Integer), code As String,
                                   driverName As String, userId As Integer) As Task
        Try

            ' When the delivery app is disabled, the method returns without loading anything or
            ' notifying anyone.
            If DeliveryAppEnabled = True Then

                Dim deliveryAppTrip As New Trip
                ' This id is copied as a string into each order's TripId, which links the orders
                ' back to this trip.
                deliveryAppTrip.Id = Guid.NewGuid
                Dim cci As New CreditCardProcessingInfo
                With cci
                    ' Only method 2 loads the Transactor credentials. Any other value sends the
                    ' info with just Method set.
                    .Method = Await GetNumericSetting("DeliveryAppCreditCardProcessing")
                    If .Method = 2 Then
                        .TransactorComId = Await GetStringSetting("TransactorComId")
                        .TransactorComKey = Await GetStringSetting("TransactorComKey")
                        .TransactorTransactionType = Await GetStringSetting("TransactorTransactionType")
                        .TransactorComWorkstation = Await GetStringSetting("TransactorComWorkstation")
                        .TransactorRequestUrl = Await GetStringSetting("TransactorRequestUrl")
                        .TransactorTerminalId = Await GetStringSetting("TransactorTerminalId")
                        .TransactorRetailerId = Await GetStringSetting("TransactorRetailerId")
                    End If
                End With
                deliveryAppTrip.CreditCardProcessingInfo = cci
                For Each orderID As Integer In orderIds
                    ' Orders load one at a time, each awaiting its own ticket and customer
                    ' lookups. Any failure ends the whole trip in the catch block, and nothing is
                    ' posted.
                    Dim orderTicket As Ticket = Await Dataservice.HttpClient.LoadOrderToSettle(orderID, VatTax)
                    orderTicket.Customer = Await Dataservice.GetCustomer(CType(orderTicket.CustomerDetailsId, Integer), False)
                    Dim order As New OrderSummary With
                        {
                            .PosOrderId = orderID,
                            .TimeStarted = orderTicket.TimeDateStamp,
                            .BalanceDue = orderTicket.BalanceDue,
                            .Delivered = False,
                            .DeliveryTime = Now,
                            .TripId = deliveryAppTrip.Id.ToString,
                            .Directions = strDirections,
                            .Id = Guid.NewGuid
                            }
                    order.Total = orderTicket.Total
                    ' The full name is trimmed first, so a missing first or last name leaves no
                    ' stray space, and the result is then capped at 255 characters.
                    order.CustomerName = Microsoft.VisualBasic.Strings.Left(Trim(orderTicket.Customer.FirstName & " " & orderTicket.Customer.LastName), 255)
                    order.Address = Trim(orderTicket.CustomerDetails.StreetNumber & " " & orderTicket.CustomerDetails.Street)
                    order.Address2 = orderTicket.CustomerDetails.Street2
                    order.Address3 = orderTicket.CustomerDetails.Street3
                    ' A null Notes value becomes an empty string, so the serialized trip carries
                    ' "" rather than null.
                    order.CustomerNotes = If(orderTicket.CustomerDetails.Notes IsNot Nothing, orderTicket.CustomerDetails.Notes, String.Empty)
                    order.AddressNotes = If(orderTicket.Customer.AdditionalNotes IsNot Nothing, orderTicket.Customer.AdditionalNotes, String.Empty)
                    order.Phone = orderTicket.Customer.PhoneNumberFormatted
                    With order
                        For Each det As TicketDetail In orderTicket.TicketDetails
                            ' Lines with item type 8 get three leading spaces, which indents them
                            ' under the entry before them in Items. This changes the loaded ticket
                            ' detail itself.
                            If det.ItemTypeId = 8 Then
                                det.ItemName = "   " & det.ItemName
                            End If

                            .Items.Add(det.ItemName)
                        Next
                    End With
                    deliveryAppTrip.Orders.Add(order)
                Next

                deliveryAppTrip.Directions = tripTicket

                deliveryAppTrip.DriverName = driverName
                deliveryAppTrip.Code = code
                deliveryAppTrip.Map = GetBytesOfImage(mapImage)

                deliveryAppTrip.StoreId = Await GetStringSetting("StoreID")
                deliveryAppTrip.TimeStamp = Now
                ' A device code of 0 means no device is assigned to the driver. The trip is then
                ' not posted, and only a warning goes out.
                If deliveryAppTrip.Code = 0 Then
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                      .Message = "The delivery app is in use but a device is not assigned to this driver. Assign a mobile device to the driver to send the driver the trip information.",
                      .MessageType = NotificationMessageType.Warning,
                      .Title = "Delivery Service Error"})
                Else
                    ' The trip is posted only when the app is enabled and a device code is set.
                    Await PostTripTicket(deliveryAppTrip, userId)
                End If
            End If
        Catch ex As System.Exception
            ' Failures while building the trip are only logged, and the user gets no notification.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function PostTripTicket(tripTicket As Trip, userId As Integer) As Task
        Try
            ' The same JSON string is both sent and stored in the transfer record, so the saved
            ' record matches exactly what was posted.
            Dim tripJson As String = JsonConvert.SerializeObject(tripTicket)
            ' Encoding.Unicode sends the body as UTF-16.
            Dim content As New StringContent(tripJson, Encoding.Unicode, "application/json")
            Dim resp As HttpResponseMessage = Await deliveryServiceHttpClient.PostAsync("api/pos/posttrip", content)
            Dim deliveryAppTrans As New DeliveryAppTransfer With {
                .Json = tripJson,
                .TimeStamp = Now,
                .StatusCode = CType(resp.StatusCode, Integer),
                .Code = tripTicket.Code,
                .Driverid = userId
            }

            ' The transfer is saved for every response, success or not, with the numeric HTTP
            ' status, the device code and the driver id.
            deliveryAppTrans.Id = Await HttpClient.SaveDeliveryAppTransfer(deliveryAppTrans)
            ' Only status 200 counts as success. Any other status, including other 2xx codes,
            ' reads the response body into a warning.
            If resp.StatusCode = HttpStatusCode.OK Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                              .Message = "Trip ticket posted to delivery service device code " & tripTicket.Code.ToString,
                              .MessageType = NotificationMessageType.Info,
                              .Title = "Trip Ticket Posted"})
            Else
                Dim responseString = Await resp.Content.ReadAsStringAsync()
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                           .Message = "Error posting trip ticket to delivery service " & responseString,
                                           .MessageType = NotificationMessageType.Warning,
                                           .Title = "Delivery Service Error"})
            End If
            ' Only while a debugger is attached, every row in Tickets has its DeliveryStatus set
            ' back to 0 after the post.
            If Diagnostics.Debugger.IsAttached Then

                Dim x = Await HttpClient.SQLExecute("Update Tickets Set DeliveryStatus=0")
            End If
        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            ' This warning also covers errors thrown before any response arrives, such as a failed
            ' connection or serialization, and in that case no transfer record is saved.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                           .Message = "Error posting trip ticket to delivery service " & ex.Message,
                           .MessageType = NotificationMessageType.Warning,
                           .Title = "Delivery Service Error"})
        End Try
    End Function

End Class
