Imports LormeTia
Imports Newtonsoft.Json.Linq

''' <summary>
''' One client call of each shape against a local stand-in of the data service: what the client
''' sends (verb, route, query, body) and what it makes of the reply.
''' </summary>
Public Class RepositoryTests
    Implements IDisposable

    Private ReadOnly _service As New LocalDataService
    Private ReadOnly _client As HttpClientAPI.Repository

    Public Sub New()
        ' The base address ends in "/api/", which is why every asserted path begins with "/api/"
        ' followed by the call's route.
        _client = New HttpClientAPI.Repository(_service.BaseAddress)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _service.Dispose()
    End Sub

    <Fact>
    Public Async Function GetWithAQuerySendsTheRouteAndReadsTheNumber() As Task
        _service.Reply(200, "3")

        Dim drawer = Await _client.UserCashDrawerAssignment(42)

        ' Single fails unless exactly one request arrived, so it also checks that the call made no
        ' extra request.
        Dim request = _service.Requests.Single()
        Assert.Equal("GET", request.Method)
        Assert.Equal("/api/users/UserCashDrawerAssignment?userId=42", request.PathAndQuery)
        Assert.Equal(3, drawer)
    End Function

    <Fact>
    Public Async Function PostSendsTheObjectAsJsonAndReadsTheAnswer() As Task
        _service.Reply(200, "true")
        Dim message As New EmployeeMessage With {.SenderID = 2, .RecipientID = 7,
            .MessageSubject = "Shift", .MessageText = "Can you cover Friday?"}

        Dim sent = Await _client.SendMessage(message)

        Dim request = _service.Requests.Single()
        Assert.Equal("POST", request.Method)
        Assert.Equal("/api/employeemessages/SendMessage", request.PathAndQuery)
        ' StartsWith allows a charset suffix after the media type, such as "application/json;
        ' charset=utf-8".
        Assert.StartsWith("application/json", request.ContentType)
        Dim body = JObject.Parse(request.Body)
        Assert.Equal(2, CInt(body("SenderID")))
        Assert.Equal(7, CInt(body("RecipientID")))
        Assert.Equal("Can you cover Friday?", CStr(body("MessageText")))
        Assert.True(sent)
    End Function

    <Fact>
    Public Async Function TypedListIsReadFromTheJsonArray() As Task
        _service.Reply(200, "[{""MessageID"":11,""MessageSubject"":""Menu"",""SenderID"":2,""MessageRead"":false}," &
                            "{""MessageID"":12,""MessageSubject"":""Hours"",""SenderID"":3,""MessageRead"":false}]")

        Dim messages = (Await _client.EmployeeMessagesList(7, True)).ToList()

        ' The Boolean goes out as "True", the text VB gives a Boolean, and the assert compares the
        ' whole path and query exactly.
        Assert.Equal("/api/employeemessages/EmployeeMessagesList?userId=7&unreadOnly=True", _service.Requests.Single().PathAndQuery)
        Assert.Equal(2, messages.Count)
        Assert.Equal(11, messages(0).MessageID)
        Assert.Equal("Hours", messages(1).MessageSubject)
        Assert.Equal(3, messages(1).SenderID)
    End Function

    <Fact>
    Public Async Function AGiftCardSaleAmountGoesOutInTheInvariantFormat() As Task
        _service.Reply(200, "17")
        ' A device set to a comma-decimal culture (as de-DE): 12.5 is written "12,5" there.
        Dim commaCulture = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        commaCulture.NumberFormat.NumberDecimalSeparator = ","
        Dim before = Globalization.CultureInfo.CurrentCulture
        Dim saleId As Integer
        ' The culture is set just around the call and restored in Finally, so a failing call
        ' cannot leave later tests on this thread with a comma separator.
        Globalization.CultureInfo.CurrentCulture = commaCulture
        Try
            saleId = Await _client.SaveGiftCardTransaction("6035551234", 42, 2, 12.5)
        Finally
            Globalization.CultureInfo.CurrentCulture = before
        End Try

        Dim request = _service.Requests.Single()
        Assert.StartsWith("/api/giftcards/SaveGiftCardTransaction?", request.PathAndQuery)
        ' PathAndQuery has no host, so one is put in front to make a Uri; ParseQueryString then
        ' decodes escapes, so the asserts compare decoded values.
        Dim query = Web.HttpUtility.ParseQueryString(New Uri("http://127.0.0.1" & request.PathAndQuery).Query)
        Assert.Equal("12.5", query("saleAmount"))
        Assert.Equal("42", query("orderId"))
        Assert.Equal(17, saleId)
    End Function

    <Fact>
    Public Async Function DoublesInOtherQueriesGoOutInTheInvariantFormatToo() As Task
        _service.Reply(200, "true")
        _service.Reply(500, "")
        ' There is one reply per call, in call order: the first call gets 200 "true", the second a
        ' 500 with no body, and the third the JSON string "report". Only the sent queries are
        ' checked afterwards.
        _service.Reply(200, """report""")
        Dim commaCulture = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        commaCulture.NumberFormat.NumberDecimalSeparator = ","
        Dim before = Globalization.CultureInfo.CurrentCulture
        Globalization.CultureInfo.CurrentCulture = commaCulture
        Try
            Await _client.VoidGiftCardServerLog(5, 42, 12.5, False, False)
            Await _client.NumericSetting("TipShare", 0.5)
            Await _client.LoyaltyCardSummaryReport(3, "6035", 1.5)
        Finally
            Globalization.CultureInfo.CurrentCulture = before
        End Try

        ' Requests enumerates in arrival order, so values(0), values(1) and values(2) belong to
        ' the first, second and third call.
        Dim values = _service.Requests.Select(Function(r) Web.HttpUtility.ParseQueryString(New Uri("http://127.0.0.1" & r.PathAndQuery).Query)).ToList()
        Assert.Equal("12.5", values(0)("amount"))
        Assert.Equal("0.5", values(1)("defaultValue"))
        Assert.Equal("1.5", values(2)("splitEvenCount"))
    End Function

    <Fact>
    Public Async Function AnAccountNameWithAnAmpersandReachesTheServiceWhole() As Task
        _service.Reply(200, "[]")

        Dim accounts = Await _client.CustomerAccountsListByName("smith & sons")

        Dim request = _service.Requests.Single()
        Assert.StartsWith("/api/customeraccounts/CustomerAccountsListByName?", request.PathAndQuery)
        Dim query = Web.HttpUtility.ParseQueryString(New Uri("http://127.0.0.1" & request.PathAndQuery).Query)
        ' An unescaped "&" would split the name into "smith " and a stray " sons" parameter; the
        ' whole decoded value and a count of one rule that out.
        Assert.Equal("smith & sons", query("query"))
        Assert.Equal(1, query.Count)
        Assert.NotNull(accounts)
    End Function

    <Fact>
    Public Async Function AnUberEatsCancelReasonWithAnAmpersandReachesTheServiceWhole() As Task
        _service.Reply(200, """ok""")

        Dim reply = Await _client.UberEatsCancelOrder("ord-1", "Out of stock & closing #2", "ITEM_ISSUE", "")

        Dim request = _service.Requests.Single()
        Assert.StartsWith("/api/ubereats/UberEatsCancelOrder?", request.PathAndQuery)
        Dim query = Web.HttpUtility.ParseQueryString(New Uri("http://127.0.0.1" & request.PathAndQuery).Query)
        Assert.Equal("Out of stock & closing #2", query("reasonInfo"))
        Assert.Equal("ITEM_ISSUE", query("denyOrderType"))
        ' A raw "#" would start a fragment and cut the query short; four parameters means all four
        ' arguments arrived, the empty last one included.
        Assert.Equal(4, query.Count)
        Assert.Equal("ok", reply)
    End Function

    <Fact>
    Public Async Function TheHotelPostingSummaryCarriesTheVatChoice() As Task
        _service.Reply(200, "{}")

        Await _client.HotelPostingSummaryList(True, New SummaryDates, "", 0, True)

        Dim request = _service.Requests.Single()
        Assert.Equal("/api/summarylists/HotelPostingSummaryList", request.PathAndQuery)
        ' The route has no query, so the choices travel in the JSON body, where VatTax must come
        ' out true.
        Assert.True(CBool(JObject.Parse(request.Body)("VatTax")))
    End Function

    <Fact>
    Public Async Function AFailedCallReturnsTheMethodsFallback() As Task
        _service.Reply(500, "")

        Dim currencies = Await _client.ForeignCurrencyList(False)

        Assert.Equal("/api/settle/foreigncurrencylist?isBackOffice=False", _service.Requests.Single().PathAndQuery)
        Assert.NotNull(currencies)
        ' The 500 answer does not throw out of the call; it returns a non-null, empty list
        ' instead.
        Assert.Empty(currencies)
    End Function

End Class
