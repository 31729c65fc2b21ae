' Builds 7shifts requests for clock punches, breaks, shift lookups and receipts, and sends all of
' them through the private Send, which catches every error and reports it in the returned object
' instead of throwing. The constructor sets the bearer token once on one HttpClient that every
' call of the instance shares. CompanyUrl forms the base of each address, and ApiTime turns each
' time into UTC text. A receipt is first built by CreateReceipt and then posted by NewReceipt or
' put again by UpdateReceipt.
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions.SevenShifts.Models
Imports SettingsHelpers

Namespace Global.PosExtensions.SevenShifts
    ''' <summary>
    ''' Client of the 7shifts service for the time clock and the receipts: time punches and breaks,
    ''' the schedule check at clock-in, and the receipt of each order. Every call goes to the API
    ''' endpoint of the settings with the access token, and answers with a SevenShiftsPosResponse
    ''' that holds the request and the response text for the 7shifts log.
    ''' </summary>
    Public Class SevenShiftsApi

        ''' <summary>
        ''' The settings are read on every call, so location, grace period and paid breaks follow
        ''' later changes; the token does not.
        ''' </summary>
        Private ReadOnly settings As SevenShiftsSettingsInfo
        Private ReadOnly client As HttpClient

        Public Sub New(sevenShiftsSettings As SevenShiftsSettingsInfo)
            settings = sevenShiftsSettings
            client = New HttpClient
            ' The token is copied into the header here, so a token changed later in the settings
            ' is not picked up by this instance.
            client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", settings.SevenShiftsAccessToken)
        End Sub

        Private ReadOnly Property CompanyUrl As String
            Get
                ' TrimEnd keeps one slash whether or not the endpoint ends in one: ".../v2/" or
                ' ".../v2" with company 12 both give ".../v2/company/12".
                Return settings.SevenShiftsApiEndpoint.TrimEnd("/"c) & "/company/" & settings.SevenShiftsCompanyId
            End Get
        End Property

        ''' <summary>
        ''' Sends one request; a failed call comes back as IsSuccessful False with the error text.
        ''' </summary>
        Private Async Function Send(method As HttpMethod, url As String, body As Object) As Task(Of SevenShiftsPosResponse)
            ' For a body-less GET the logged request is the URL itself.
            Dim result As New SevenShiftsPosResponse With {.Request = If(body Is Nothing, url, JsonConvert.SerializeObject(body))}
            Try
                Using request As New HttpRequestMessage(method, url)
                    ' The content reuses the text already in Request, so what is logged is exactly
                    ' what is sent.
                    If body IsNot Nothing Then request.Content = New StringContent(result.Request, Encoding.UTF8, "application/json")
                    Using response = Await client.SendAsync(request)
                        result.Response = Await response.Content.ReadAsStringAsync()
                        result.IsSuccessful = response.IsSuccessStatusCode
                        If result.IsSuccessful Then
                            ' A success body must be a JSON object; if it is not, Parse throws and
                            ' the catch below marks the call as failed even though the server
                            ' accepted it.
                            Dim data = JObject.Parse(result.Response)("data")
                            If TypeOf data Is JObject Then
                                result.Id = CStr(data("id"))
                                result.ReceiptId = CStr(data("receipt_id"))
                            ElseIf TypeOf data Is JArray Then
                                ' An array answer, as from the shift lookup, puts its element
                                ' count in Id; any other shape of data leaves Id and ReceiptId
                                ' unset.
                                result.Id = CType(data, JArray).Count.ToString
                            End If
                        Else
                            result.ErrorMessage = response.ReasonPhrase & " " & result.Response
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                result.IsSuccessful = False
                result.ErrorMessage = ex.Message
            End Try
            Return result
        End Function

        Private Shared Function ApiTime(value As Date) As String
            ' Local times are converted before the literal Z is appended, e.g. 14:30 local at
            ' UTC-5 is sent as 19:30:00Z.
            Return value.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
        End Function

        ''' <summary>
        ''' Clocks the user in with the role of his job.
        ''' </summary>
        Public Async Function CreateTimePunch(userId As String, roleId As String, clockedIn As Date) As Task(Of SevenShiftsPosResponse)
            ' Val reads only the leading number, so "12abc" sends 12 and a non-numeric id sends 0
            ' instead of throwing.
            Dim punch As New SevenShiftsTimePunch.Rootobject With {.location_id = CInt(Val(settings.SevenShiftsLocationId)),
                                                                 .user_id = CInt(Val(userId)), .role_id = CInt(Val(roleId)),
                                                                 .clocked_in = ApiTime(clockedIn)}
            Return Await Send(HttpMethod.Post, CompanyUrl & "/time_punches", punch)
        End Function

        ''' <summary>
        ''' Clocks the punch out.
        ''' </summary>
        Public Async Function UpdateTimePunch(timePunchId As String, clockedOut As Date, approved As Boolean) As Task(Of SevenShiftsPosResponse)
            ' The anonymous type sends only clocked_out and approved, named exactly as its
            ' members.
            Return Await Send(HttpMethod.Put, CompanyUrl & "/time_punches/" & timePunchId, New With {.clocked_out = ApiTime(clockedOut), .approved = approved})
        End Function

        Public Async Function StartBreak(timeSheet As TimeSheet) As Task(Of SevenShiftsPosResponse)
            ' Only the in time is sent, taken from the clock at the moment of the call; EndBreak
            ' sends only out. Both address the punch by the sheet's ThirdPartyId.
            Dim breaks = New List(Of SevenShiftsTimePunch.Break) From {New SevenShiftsTimePunch.Break With {.paid = settings.SevenShiftsPaidBreaks, ._in = ApiTime(Now)}}
            Return Await Send(HttpMethod.Put, CompanyUrl & "/time_punches/" & timeSheet.ThirdPartyId, New With {.breaks = breaks})
        End Function

        Public Async Function EndBreak(timeSheet As TimeSheet) As Task(Of SevenShiftsPosResponse)
            Dim breaks = New List(Of SevenShiftsTimePunch.Break) From {New SevenShiftsTimePunch.Break With {.paid = settings.SevenShiftsPaidBreaks, .out = ApiTime(Now)}}
            Return Await Send(HttpMethod.Put, CompanyUrl & "/time_punches/" & timeSheet.ThirdPartyId, New With {.breaks = breaks})
        End Function

        ''' <summary>
        ''' Looks for the user's shifts that start within the grace period or have started; Id holds
        ''' how many were found.
        ''' </summary>
        Public Async Function RetrieveScheduleShift(userId As String) As Task(Of SevenShiftsPosResponse)
            ' The window finds shifts starting no later than now plus the grace period and not yet
            ' ended: with 15 minutes at 8:50, a 9:00 shift matches and a 9:10 one does not.
            Dim until = ApiTime(Now.AddMinutes(settings.SevenShiftsScheduleGracePeriod))
            Dim url = CompanyUrl & "/shifts?location_id=" & settings.SevenShiftsLocationId & "&user_id=" & Uri.EscapeDataString(If(userId, "")) &
                      "&start[lte]=" & Uri.EscapeDataString(until) & "&end[gte]=" & Uri.EscapeDataString(ApiTime(Now))
            Return Await Send(HttpMethod.Get, url, Nothing)
        End Function

        ''' <summary>
        ''' The receipt of an order, amounts in cents; without details it carries no lines.
        ''' </summary>
        Public Function CreateReceipt(order As Ticket, details As IEnumerable(Of TicketDetail), vatTax As Boolean) As SevenShiftsReceipt.Rootobject
            ' With vatTax the subtotal is taken to include tax, so tax is removed for net:
            ' subtotal 10.00, discount 1.00, tax 0.80 give net 820 and gross 900 cents; without
            ' it, 900 and 980.
            Dim tax As Double = order.Tax1.GetValueOrDefault + order.Tax2.GetValueOrDefault + order.Tax3.GetValueOrDefault
            Dim net As Double = order.Subtotal.GetValueOrDefault - order.Discount.GetValueOrDefault - If(vatTax, tax, 0)
            Dim receipt As New SevenShiftsReceipt.Rootobject With {
                .receipt_id = order.TicketId.ToString,
                .location_id = CInt(Val(settings.SevenShiftsLocationId)),
                .receipt_date = ApiTime(order.TimeDateStamp.GetValueOrDefault(Now)),
                .net_total = CInt(Math.Round(net * 100)),
                .gross_total = CInt(Math.Round((net + tax) * 100)),
                .total_receipt_discounts = CInt(Math.Round(order.Discount.GetValueOrDefault * 100)),
                .external_user_id = order.UserId.GetValueOrDefault.ToString,
                .order_type = order.OrderTypeId.GetValueOrDefault.ToString,
                .status = "closed"}
            If details IsNot Nothing Then
                For Each item In details
                    ' The unit price is rounded to cents before it is multiplied, so 2.50 times 3
                    ' gives 750; gross and net line prices are the same.
                    Dim price = CInt(Math.Round(item.Price.GetValueOrDefault * 100))
                    receipt.receipt_lines.Add(New SevenShiftsReceipt.Receipt_Lines With {
                        .external_item_id = item.ItemId.GetValueOrDefault.ToString,
                        .external_category_ids = New List(Of String) From {item.MenuCategoryId.GetValueOrDefault.ToString},
                        .quantity = CInt(item.Quantity.GetValueOrDefault),
                        .price = price,
                        .gross_item_price = CInt(price * item.Quantity.GetValueOrDefault),
                        .net_item_price = CInt(price * item.Quantity.GetValueOrDefault),
                        .status = "closed",
                        .created = item.TimeDateStamp.GetValueOrDefault(Now)})
                Next
            End If
            Return receipt
        End Function

        Public Async Function NewReceipt(receipt As SevenShiftsReceipt.Rootobject) As Task(Of SevenShiftsPosResponse)
            Return Await Send(HttpMethod.Post, CompanyUrl & "/receipts", receipt)
        End Function

        ''' <summary>
        ''' receiptUuid picks the receipt to replace; the whole built receipt is sent again.
        ''' </summary>
        Public Async Function UpdateReceipt(receipt As SevenShiftsReceipt.Rootobject, receiptUuid As String) As Task(Of SevenShiftsPosResponse)
            Return Await Send(HttpMethod.Put, CompanyUrl & "/receipts/" & receiptUuid, receipt)
        End Function

    End Class
End Namespace
