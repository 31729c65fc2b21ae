' Wraps the Cloudbeds REST calls the room-charge screen needs: reading checked-in reservations,
' hotel details and taxes, and posting custom items, adjustments and voids. Each API call builds
' its own HttpClient carrying the bearer token and the baseAddress set up in the other part of
' this class, reads the body as text, and passes request, response and body to
' SaveCloudbedsTransaction before it looks at the result. After a custom-item post, ShowResponse
' fills the result panel. For a newly posted item, SaveRoomPost then records the charge locally,
' settles the order and stores the room charge id that later signature slips use.
Imports System.IO
Imports System.Net.Http
Imports System.Windows.Input
Imports LormeTia
Imports Newtonsoft.Json
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports Xamarin.Essentials
Imports SettingsHelpers
Imports System.Net.Http.Headers
Imports PosExtensions
Imports PosExtensions.Cloudbeds
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports NormeVia.ViewModels.Base

Partial Public Class CloudbedsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Fetches reservations with guest details and turns the checked-in ones into display rows.
    ''' After a notification, it returns Nothing on 401, on any other status that is not 200, and on
    ''' any exception, so callers must handle Nothing.
    ''' </summary>
    Private Async Function GetReservationsAPI() As Task(Of List(Of ReservationDisplay))
        Try
            Dim response As HttpResponseMessage
            Dim responseString As String
            ' The client is created and disposed on every call, and token is read from the field
            ' at call time, so InitialSetup must already have loaded it or the header carries an
            ' empty bearer value.
            Using client As New HttpClient()
                client.BaseAddress = New Uri(baseAddress)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                client.DefaultRequestHeaders.Add("Authorization", "Bearer " & token)
                response = Await client.GetAsync("getReservations?includeGuestsDetails=true")
                responseString = Await response.Content.ReadAsStringAsync()
                ' The exchange is recorded before the status check, so failed calls are logged as
                ' well as successful ones.
                Dim y = Await SaveCloudbedsTransaction("", response, responseString, "get-reservations")
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    Dim cloudbedsReservationRoot = JsonConvert.DeserializeObject(Of CloudbedsReservationRoot)(responseString)
                    Dim reservations = New List(Of ReservationDisplay)
                    ' If the body has no Data array, the loop throws and the catch below reports a
                    ' general error instead of returning an empty list.
                    For Each item In cloudbedsReservationRoot.Data
                        ' The status is upper-cased and underscores become spaces, so "checked_in"
                        ' and "CHECKED IN" both normalise to "CHECKED IN". Every other status is
                        ' skipped.
                        If Replace(item.Status.ToString().ToUpper(), "_", " ") = "CHECKED IN" Then
                            ' First name, last name and room are all read from the GuestList entry
                            ' keyed by the reservation's GuestId converted to text. The balance,
                            ' full guest name and id come from the reservation itself.
                            Dim reservationDisplay As New ReservationDisplay With {
                                .Balance = item.Balance,
                                .GuestName = item.GuestName,
                                .FirstName = item.GuestList(item.GuestId.ToString()).GuestFirstName,
                                .LastName = item.GuestList(item.GuestId.ToString()).GuestLastName,
                                .Status = Replace(item.Status.ToString().ToUpper(), "_", " "),
                                .ReservationId = item.ReservationId,
                                .Room = item.GuestList(item.GuestId.ToString()).RoomName
                            }
                            reservations.Add(reservationDisplay)
                        End If
                    Next
                    Return reservations
                ElseIf response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                    ' A 401 gets its own message pointing at the API token, so the user can tell a
                    ' bad token apart from connectivity or settings problems.
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "Unauthorized - Verify that the Cloudbeds API token is valid and try again", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds Get Reservations Error"})
                    Return Nothing
                Else
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - Verify that the pos station is online and the Cloudbeds settings are valid", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds Get Reservations Error"})
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            ' Exceptions from the request and from deserialisation both end here, and the user
            ' sees the exception text.
            WriteErrorLog(ex, "GetReservationsAPI")
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - " & ex.Message, .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds Get Reservations Error"})
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lays out the result panel after PostCustomItem: seven label/value rows, then colours, icon
    ''' and buttons by outcome. Success with an "already" notice shows yellow, success otherwise
    ''' shows green and saves locally, and failure shows red. If the response itself is Nothing,
    ''' reading response.Data throws and the catch leaves Try Again showing.
    ''' </summary>
    Private Async Function ShowResponse(response As PostCustomItemResponse) As Task
        Try
            ' Hides the please-wait panel that ProcessRoomCharge showed before posting.
            PleaseWaitVisible = False
            ResponseVisible = True
            TryAgainButtonVisible = False
            ResponseFieldText1 = TT_GUESTNAME
            ResponseFieldText2 = TT_RESERVATIONID
            ResponseFieldText3 = TT_ORDERNUMBER
            ResponseFieldText4 = TT_BALANCEDUE
            ResponseFieldText5 = TT_TRANSACTIONAMOUNT
            ResponseFieldText6 = TT_TransactionId
            ResponseFieldText7 = TT_NOTES
            ' The guest name comes from the loaded Reservations by the selected id and is Nothing
            ' if the selection is no longer in the list.
            ResponseFieldValue1 = Reservations.Where(Function(x) x.ReservationId = SelectedReservationId).Select(Function(x) x.GuestName).FirstOrDefault()
            ResponseFieldValue2 = SelectedReservationId
            ResponseFieldValue3 = CurrentOrder.OrderId.ToString()
            ResponseFieldValue4 = FormatCurrency(_balanceDue)
            ' This shows the total charged, for example a charge of 12.50 plus a gratuity of 2.00
            ' displays 14.50 as currency. CDbl throws on non-numeric text, which ends in the
            ' catch.
            ResponseFieldValue5 = FormatCurrency(CDbl(ChargeAmountText) + CDbl(GratuityAmountText))
            ' The transaction id and notice are filled only when the reply carries Data; otherwise
            ' they keep whatever values they had before.
            If response.Data IsNot Nothing Then
                ResponseFieldValue6 = response.Data.transactionID
                ResponseFieldValue7 = response.Data.notice
            End If
            If response.Success Then
                ' On success, Data is read without a null check. A success whose notice contains
                ' "already" (a case-sensitive match) skips SaveRoomPost, so no second local room
                ' charge or settlement is written for it.
                If response.Data.notice IsNot Nothing AndAlso response.Data.notice.Contains("already") Then
                    ResultsBackgroundColor = "Yellow"
                    ResultsForegroundColor = "Black"
                    ResponseIconData = responseIconError
                    ResponseButtonsVisible = True
                    TryAgainButtonVisible = False
                Else
                    ResultsBackgroundColor = "Green"
                    ResultsForegroundColor = "White"
                    ' GetSelectedRoomNumber returns "error" when the selection can't be found, and
                    ' that text then shows in the header.
                    TransactionResultHeaderText = "POSTED TO ROOM " & GetSelectedRoomNumber()
                    ResponseIconData = responseIconCheckMark
                    ResponseButtonsVisible = True
                    TryAgainButtonVisible = False
                    ' Only a newly posted item is saved locally. SaveRoomPost handles and reports
                    ' its own errors, so the green panel stays even if local saving fails.
                    Await SaveRoomPost(response)
                End If
            Else
                ' On failure the amount row is blanked, and the header shows the API's notice only
                ' when the reply has Data.
                ResponseFieldText5 = ""
                ResponseFieldValue5 = ""
                If response.Data IsNot Nothing Then
                    TransactionResultHeaderText = response.Data.notice
                End If
                ResponseIconData = responseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"
                ResponseButtonsVisible = False
                ' Try Again replaces the response buttons. Its TRYAGAIN case just hides this
                ' panel, so the user returns to the entry view with the same selection and
                ' amounts.
                TryAgainButtonVisible = True
            End If
        Catch ex As Exception
            ' Errors while filling the panel are logged only. Try Again is still offered so the
            ' user is not stuck on the result view.
            WriteErrorLog(ex, "ShowResponse")
            ResponseButtonsVisible = False
            TryAgainButtonVisible = True
        End Try
    End Function

    ''' <summary>
    ''' Runs only after a new successful post. It first inserts the local room charge, because the
    ''' id returned there is passed to SaveTransaction and to the signature slip.
    ''' </summary>
    Private Async Function SaveRoomPost(response As PostCustomItemResponse) As Task
        Try
            ' If the selection is missing from Reservations, this is Nothing. Reading .Room then
            ' throws, and the catch reports that the post succeeded but local saving failed.
            Dim selectedReservation = Reservations.Where(Function(x) x.ReservationId = SelectedReservationId).FirstOrDefault()
            ' The soldProductId from the Cloudbeds reply ties the local record to the posted item.
            ' The id is kept in _currentRoomChargeId so the SIGNATURESLIP button can reprint the
            ' slip later.
            _currentRoomChargeId = Await HttpClient.InsertCloudbedsRoomCharge(CurrentOrder.OrderId.GetValueOrDefault, selectedReservation.Room, selectedReservation.GuestName, 1, CDbl(ChargeAmountText), CDbl(GratuityAmountText), response.Data.soldProductId, SelectedReservationId, CurrentOrder.CashierUserId)
            ' The amounts come from ChargeAmountText and GratuityAmountText, and the new room
            ' charge id is passed along with the order.
            Dim transactionResult = Await HttpClient.SaveTransaction(6, CDbl(ChargeAmountText), CDbl(ChargeAmountText), 0, CDbl(GratuityAmountText), CurrentOrder, 1, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, _currentRoomChargeId, 0, 0)
            ' The customer receipt is triggered only when SaveTransaction reports the order as
            ' settled.
            If transactionResult.IsSettled Then
                ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
            End If
            ' The automatic slip is printed only when the setting loaded in InitialSetup is on. It
            ' passes only the room charge id and zeros for every other argument.
            If _roomChargeAutoPrintPostSignatureSlip Then
                Dim img = Await Me.HttpClient.CloudbedsSignatureSlip(_currentRoomChargeId, 0, 0, 0, 0, 0, 0, 0)
                Dataservice.PrintReport(img)
            End If

        Catch ex As Exception
            ' Errors are logged and shown to the user, and no void is sent for the item already posted.
            WriteErrorLog(ex, "SaveRoomPost")
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "Posted to Cloudbeds but the local room charge could not be saved - " & ex.Message, .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds Room Post Error"})
        End Try
    End Function


    ''' <summary>
    ''' Sends the items as multipart form data and returns the deserialised body whatever the HTTP
    ''' status, so callers read Success from the body. It returns Nothing only for
    ''' FileNotFoundException, and other exceptions reach the caller.
    ''' </summary>
    Public Async Function PostCustomItem(customItem As CustomItem) As Task(Of PostCustomItemResponse)
        Try
            ''post to /postCustomItem
            Using client As New HttpClient(), request As New HttpRequestMessage(HttpMethod.Post, New Uri(baseAddress & "postCustomItem"))
                request.Headers.Add("Authorization", "Bearer " & token)
                Dim contentString As New MultipartFormDataContent()
                contentString.Add(New StringContent(customItem.ReservationId), "reservationID")
                ' The items are sent twice: once as one JSON array under "items", and again as
                ' flattened form fields. Only five fields are flattened, so ItemTaxes travel only
                ' inside the JSON copy.
                Dim itemsJson As String = JsonConvert.SerializeObject(customItem.Items.ToArray())
                contentString.Add(New StringContent(itemsJson), "items")
                ' For two items this adds items[0][appItemID] through items[0][itemNote], then the
                ' same five keys with index 1.
                For i = 0 To customItem.Items.Count - 1
                    contentString.Add(New StringContent(customItem.Items(i).AppItemId), "items[" + i.ToString() + "][appItemID]")
                    contentString.Add(New StringContent(customItem.Items(i).ItemQuantity.ToString()), "items[" + i.ToString() + "][itemQuantity]")
                    contentString.Add(New StringContent(customItem.Items(i).ItemPrice.ToString()), "items[" + i.ToString() + "][itemPrice]")
                    contentString.Add(New StringContent(customItem.Items(i).ItemName), "items[" + i.ToString() + "][itemName]")
                    contentString.Add(New StringContent(customItem.Items(i).ItemNote), "items[" + i.ToString() + "][itemNote]")
                Next
                request.Content = contentString
                Dim response = Await client.SendAsync(request)
                Dim responseString = Await response.Content.ReadAsStringAsync()
                ' The whole CustomItem, including RoomId and ReferenceId, is serialised as the
                ' logged request text even though the form itself does not send those two fields.
                Dim y = Await SaveCloudbedsTransaction(JsonConvert.SerializeObject(customItem), response, responseString, "post-custom-item")
                Return JsonConvert.DeserializeObject(Of PostCustomItemResponse)(responseString)
            End Using

        Catch ex As FileNotFoundException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Posts a single adjustment as four multipart fields and, like PostCustomItem, returns the
    ''' deserialised body regardless of status, or Nothing only for FileNotFoundException.
    ''' </summary>
    Public Async Function PostAdjustment(item As postAdjustmentItemInfo) As Task(Of PostCustomItemResponse)
        Try
            ''post to /postAdjustment
            Using client As New HttpClient(), request As New HttpRequestMessage(HttpMethod.Post, New Uri(baseAddress & "postAdjustment"))
                request.Headers.Add("Authorization", "Bearer " & token)
                Dim contentString As New MultipartFormDataContent()
                contentString.Add(New StringContent(item.reservationId), "reservationID")
                contentString.Add(New StringContent(item.type), "type")
                contentString.Add(New StringContent(item.amount.ToString()), "amount")
                contentString.Add(New StringContent(item.notes), "notes")

                request.Content = contentString
                Dim response = Await client.SendAsync(request)
                Dim responseString = Await response.Content.ReadAsStringAsync()
                Dim y = Await SaveCloudbedsTransaction(JsonConvert.SerializeObject(item), response, responseString, "post-adjustment")
                Return JsonConvert.DeserializeObject(Of PostCustomItemResponse)(responseString)
            End Using

        Catch ex As FileNotFoundException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Voids a posted item by reservation and sold product id. It returns True only for HTTP 200;
    ''' other statuses give False, and exceptions are logged and give False.
    ''' </summary>
    Public Async Function PostVoidItem(reservationId As String, soldProductId As String) As Task(Of Boolean)
        Try
            Using client As New HttpClient()
                client.BaseAddress = New Uri(baseAddress)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                client.DefaultRequestHeaders.Add("Authorization", "Bearer " & token)
                ''post to /postVoidItem
                Dim contentString As New List(Of KeyValuePair(Of String, String))()
                contentString.Add(New KeyValuePair(Of String, String)("reservationID", reservationId))
                contentString.Add(New KeyValuePair(Of String, String)("soldProductID", soldProductId))
                ' The form is URL-encoded rather than multipart, and "postVoidItem" is resolved
                ' against the client's BaseAddress.
                Dim response = Await client.PostAsync("postVoidItem", New FormUrlEncodedContent(contentString))
                Dim responseString = Await response.Content.ReadAsStringAsync()
                ' The logged request is the key/value list serialised as JSON.
                Dim y = Await SaveCloudbedsTransaction(JsonConvert.SerializeObject(contentString), response, responseString, "post-void-item")
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "PostVoidItem")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the property's taxes and fees. Like GetReservationsAPI, it returns the parsed body on
    ''' 200 and Nothing after a notification on 401, on any other status, or on an exception.
    ''' </summary>
    Private Async Function GetTaxesAndFees(propertyId As String) As Task(Of GetTaxesAndFeesResponse)
        Try
            Dim response As HttpResponseMessage
            Dim responseString As String
            Using client As New HttpClient()
                client.BaseAddress = New Uri(baseAddress)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                client.DefaultRequestHeaders.Add("Authorization", "Bearer " & token)
                response = Await client.GetAsync("getTaxesAndFees?propertyID=" & propertyId)
                responseString = Await response.Content.ReadAsStringAsync()
                Await SaveCloudbedsTransaction("", response, responseString, "get-taxes-and-fees")
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    Dim result = JsonConvert.DeserializeObject(Of GetTaxesAndFeesResponse)(responseString)
                    Return result
                ElseIf response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "Unauthorized - Verify that the Cloudbeds API token is valid and try again", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetTaxesAndFees Error"})
                    Return Nothing
                Else
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - Verify that the pos station is online and the Cloudbeds settings are valid", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetTaxesAndFees Error"})
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetTaxesAndFees")
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - " & ex.Message, .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetTaxesAndFees Error"})
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Reads the hotel details. GetTaxExclusive needs the propertyID from these before it can call
    ''' GetTaxesAndFees.
    ''' </summary>
    Private Async Function GetHotelDetails() As Task(Of GetHotelDetailsResponse)
        Try
            Dim response As HttpResponseMessage
            Dim responseString As String
            Using client As New HttpClient()
                client.BaseAddress = New Uri(baseAddress)
                client.DefaultRequestHeaders.Accept.Clear()
                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
                client.DefaultRequestHeaders.Add("Authorization", "Bearer " & token)
                response = Await client.GetAsync("getHotelDetails")
                responseString = Await response.Content.ReadAsStringAsync()
                Await SaveCloudbedsTransaction("", response, responseString, "get-hotel-details")
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    Dim result = JsonConvert.DeserializeObject(Of GetHotelDetailsResponse)(responseString)
                    Return result
                ElseIf response.StatusCode = Net.HttpStatusCode.Unauthorized Then
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "Unauthorized - Verify that the Cloudbeds API token is valid and try again", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetHotelDetails Error"})
                    Return Nothing
                Else
                    WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - Verify that the pos station is online and the Cloudbeds settings are valid", .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetHotelDetails Error"})
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetHotelDetails")
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Message = "General Error - " & ex.Message, .MessageType = NotificationMessageType.Error, .Title = "Cloudbeds GetHotelDetails Error"})
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Stores one API exchange through the HttpClient member and returns the id that call gives
    ''' back. It returns 0 when storing fails, and it never throws, so logging problems cannot
    ''' interrupt the API call being logged.
    ''' </summary>
    Private Async Function SaveCloudbedsTransaction(request As String, response As HttpResponseMessage, responseString As String, transactionType As String) As Task(Of Integer)
        Try
            Dim requestId As String = String.Empty
            ' The header names are matched with a case-sensitive substring test. When several
            ' headers match, the first value of the last one wins; with none, RecordId stays an
            ' empty string.
            For Each kvp In response.Headers
                If kvp.Key.Contains("X-Request-ID") Then
                    requestId = kvp.Value(0)
                End If
            Next

            Dim cloudbedsTransaction As New CloudbedsTransaction With {
                .Request = request,
                .Response = responseString,
                .RecordId = requestId,
                .StatusCode = response.StatusCode.ToString,
                .TimeStamp = Now,
                .TransactionType = transactionType
            }
            Dim result = Await HttpClient.SaveCloudbedsTransaction(cloudbedsTransaction)
            Return result

        Catch ex As Exception
            WriteErrorLog(ex, "SaveCloudbedsTransaction")
            Return 0
        End Try

    End Function
End Class
