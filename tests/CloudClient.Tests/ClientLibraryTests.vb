' Runs the cloud client against a local HTTP service that replays queued status codes and bodies
' and records each request it receives, so a test can check both what the client sent and what it
' returned. The client's messenger notifications are gathered into lists while the test instance
' is registered. Most tests start from SignedInClient, so in those tests the token POST is the
' first recorded request, and later checks skip or count around it.
Imports System.Net
Imports CloudClient.Messaging
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia

''' <summary>
''' The cloud client's rules that the card, loyalty and update jobs rest on: how it signs in and
''' keeps its token, what it refuses before sending, and the shape of what it sends and returns.
''' </summary>
Public Class ClientLibraryTests
    Implements IDisposable

    ''' <summary>
    ''' The token is 61 characters, longer than the 50 the grant message keeps, so the truncation
    ''' test can tell a cut token from a whole one.
    ''' </summary>
    Private Const Token As String = "tok-0123456789abcdefghijklmnopqrstuvwxyz-0123456789abcdefghij"
    Private Const Granted As String = "{""access_token"":""" & Token & """,""token_type"":""bearer"",""expires_in"":""3600"",""userName"":""store@example.com""}"

    Private ReadOnly _service As New LocalCloudService
    Private ReadOnly _authErrors As New List(Of AuthenticationErrorMessage)
    Private ReadOnly _notifications As New List(Of NotificationMessageInfo)
    Private ReadOnly _results As New List(Of CloudClientShowResultsMessage)

    ''' <summary>
    ''' Each handler is keyed by this instance, so the three lists only collect messages published
    ''' while this test object is registered.
    ''' </summary>
    Public Sub New()
        WeakReferenceMessenger.Default.Register(Of ClientLibraryTests, AuthenticationErrorMessage)(Me, Sub(r, m) r._authErrors.Add(m))
        WeakReferenceMessenger.Default.Register(Of ClientLibraryTests, NotificationMessageInfo)(Me, Sub(r, m) r._notifications.Add(m))
        WeakReferenceMessenger.Default.Register(Of ClientLibraryTests, CloudClientShowResultsMessage)(Me, Sub(r, m) r._results.Add(m))
    End Sub

    ''' <summary>
    ''' Unregistering here keeps a finished test's lists from collecting messages published by the
    ''' next test in the class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        WeakReferenceMessenger.Default.UnregisterAll(Me)
        _service.Dispose()
    End Sub

    ''' <summary>
    ''' The password holds an ampersand and a space, so the sign-in form must encode them. The url
    ''' defaults to the local service's own address, which the client accepts.
    ''' </summary>
    Private Function Settings(Optional url As String = Nothing, Optional userName As String = "store@example.com") As CloudServiceSettingsInfo
        Return New CloudServiceSettingsInfo With {.url = If(url, _service.Url), .UserName = userName,
            .Password = "p&ss word", .MerchantId = "M1", .StoreId = "S1"}
    End Function

    ''' <summary>
    ''' The grant reply is queued before InitialSetup because setup itself posts for the token; the
    ''' returned client already holds Token.
    ''' </summary>
    Private Async Function SignedInClient() As Task(Of ClientLibrary)
        _service.Reply(200, Granted)
        Dim client As New ClientLibrary
        Await client.InitialSetup(Settings())
        Return client
    End Function

    <Fact>
    Public Async Function SignInPostsThePasswordGrantAsAFormAndKeepsTheToken() As Task
        Dim client = Await SignedInClient()

        ' Single also proves setup sent exactly one request. Parsing the body as a query string
        ' checks that the ampersand and the space arrive encoded and decode back unchanged.
        Dim request = _service.Requests.Single()
        Assert.Equal("POST", request.Method)
        Assert.Equal("/Token", request.Path)
        Assert.StartsWith("application/x-www-form-urlencoded", request.ContentType)
        Dim form = Web.HttpUtility.ParseQueryString(request.Body)
        Assert.Equal("password", form("grant_type"))
        Assert.Equal("store@example.com", form("username"))
        Assert.Equal("p&ss word", form("password"))
        Assert.Equal("Custom", request.Headers("User-Agent"))
        Assert.Contains("application/json", request.Headers("Accept"))
        Assert.Contains("application/x-www-form-urlencoded", request.Headers("Accept"))
        Assert.Equal(Token, client.AccessToken)
    End Function

    <Fact>
    Public Async Function GrantedTokenMessageShowsOnlyTheFirstFiftyCharactersOfTheToken() As Task
        Dim client = Await SignedInClient()
        ' A second grant reply is needed because GetApiToken posts again rather than reusing the
        ' token from setup.
        _service.Reply(200, Granted)

        Dim message = Await client.GetApiToken()

        Assert.Contains("Access Token Granted", message)
        Assert.Contains("Username: store@example.com", message)
        ' The message keeps Left(Token, 50) followed by four dots and a CRLF, and the full
        ' 61-character token must not appear anywhere in it.
        Assert.Contains("Access token: " & Left(Token, 50) & "...." & vbCrLf, message)
        Assert.DoesNotContain(Token, message)
        Assert.Contains("Token type: bearer", message)
    End Function

    <Fact>
    Public Async Function InvalidGrantDropsTheTokenSoRequestsAreRefused() As Task
        Dim client = Await SignedInClient()
        _service.Reply(400, "{""error"":""invalid_grant"",""error_description"":""bad""}")

        Dim message = Await client.GetApiToken()

        Assert.Contains("invalid_grant: The user name or password is incorrect.", message)
        Assert.Null(client.AccessToken)
        Assert.Equal(message, _authErrors.Single().Message)
        Assert.Equal(NotificationMessageType.Error, _notifications.Single().MessageType)
        ' With the token dropped, GetRequest answers from the client itself. The count of 2 is the
        ' setup POST plus the failed GetApiToken POST, with nothing sent for the GET.
        Assert.Equal("invalid access token", Await client.GetRequest("api/cards?storeId=S1"))
        Assert.Equal(2, _service.Requests.Count)
    End Function

    <Fact>
    Public Async Function AReplyThatIsNotJsonIsAConnectionErrorAndLeavesNoToken() As Task
        _service.Reply(200, "<html>down</html>")
        Dim client As New ClientLibrary
        Await client.InitialSetup(Settings())

        Assert.Null(client.AccessToken)
        Assert.Equal("Cloud Service Connection Error", _notifications.Single().Title)
    End Function

    ''' <summary>
    ''' Both a bare root and a one-segment path are rejected. Because Requests stays empty, neither
    ''' InitialSetup nor GetApiToken contacted the service.
    ''' </summary>
    <Theory>
    <InlineData("http://127.0.0.1:{0}/")>
    <InlineData("http://127.0.0.1:{0}/store")>
    Public Async Function AUrlWithoutACloudServiceNameIsRefusedBeforeSending(url As String) As Task
        Dim client As New ClientLibrary
        Await client.InitialSetup(Settings(String.Format(url, _service.Port)))

        Assert.Equal("Invalid cloud service url", Await client.GetApiToken())
        Assert.Empty(_service.Requests)
        Assert.Null(client.AccessToken)
    End Function

    <Fact>
    Public Async Function ThePlaceholderUserNameIsRefusedBeforeSending() As Task
        Dim client As New ClientLibrary
        Await client.InitialSetup(Settings(userName:="Test@Test.com"))

        Assert.Equal("Invalid cloud service username", Await client.GetApiToken())
        Assert.Empty(_service.Requests)
    End Function

    <Fact>
    Public Async Function GetRequestsCarryOneBearerTokenAndReturnTheBody() As Task
        Dim client = Await SignedInClient()
        _service.Reply(200, "{""valid"":true}")
        ' Replies are consumed in the order queued, so the first GET gets the JSON object and the
        ' second gets the array.
        _service.Reply(200, "[1,2]")

        Assert.Equal("{""valid"":true}", Await client.GetRequest("/api/loyaltycardisvalid?trackData=123&merchantId=M1"))
        Assert.Equal("[1,2]", Await client.GetRequest("api/rewards/cardidlookup?phone=555"))

        ' Skip(1) drops the sign-in POST. One path is passed with a leading slash and one without,
        ' and both arrive with exactly one.
        Dim gets = _service.Requests.Skip(1).ToList()
        Assert.Equal("/api/loyaltycardisvalid?trackData=123&merchantId=M1", gets(0).Path)
        Assert.Equal("/api/rewards/cardidlookup?phone=555", gets(1).Path)
        Assert.All(gets, Sub(g)
                             Assert.Equal("GET", g.Method)
                             Assert.Equal("Bearer " & Token, g.Headers("Authorization"))
                         End Sub)
    End Function

    <Fact>
    Public Async Function AStoreIdStillXxxxIsRefusedWithoutContactingTheService() As Task
        Dim client = Await SignedInClient()

        Assert.Equal("invalid store id", Await client.GetRequest("api/orders?StoreId=XXXX"))
        ' Single means only the sign-in POST was recorded, so the XXXX store id is caught on the
        ' path before any GET is sent.
        Assert.Single(_service.Requests)
    End Function

    <Fact>
    Public Async Function AFailedGetReturnsTheErrorTextFollowedByThePath() As Task
        Dim client = Await SignedInClient()
        ' With an empty body, the 500 in the result can only come from the status code. The path
        ' is appended exactly as passed.
        _service.Reply(500, "")

        Dim result = Await client.GetRequest("api/orders?storeId=S1")

        Assert.StartsWith("Get request error: ", result)
        Assert.Contains("500", result)
        Assert.EndsWith("api/orders?storeId=S1", result)
    End Function

    <Fact>
    Public Async Function PostSendsTheJsonBodyAndReturnsTheCodeAndTheBodyWithoutQuotes() As Task
        Dim client = Await SignedInClient()
        ' The body is a JSON string literal, and the result drops its quotes, giving queued rather
        ' than the quoted form.
        _service.Reply(200, """queued""")
        Const json As String = "{""to"":""5551234"",""text"":""Your order is ready""}"

        Dim result = Await client.PostRequest(DatabaseRoutines.CloudServiceTransactionType.SendSms, "api/sms", json)

        Assert.Equal("Success (code 200): queued", result)
        Dim post = _service.Requests.Last()
        Assert.Equal("POST", post.Method)
        Assert.Equal("/api/sms", post.Path)
        Assert.Equal("application/json; charset=utf-8", post.ContentType)
        Assert.Equal(json, post.Body)
        Assert.Equal("Bearer " & Token, post.Headers("Authorization"))
        Assert.Empty(_results)
    End Function

    <Fact>
    Public Async Function ACardPostThatIsNotFoundReturns404AndShowsTheServiceError() As Task
        Dim client = Await SignedInClient()
        _service.Reply(CInt(HttpStatusCode.NotFound), "{""message"":""no card""}")

        Dim result = Await client.PostRequest(DatabaseRoutines.CloudServiceTransactionType.VerifyCard, "api/cards/verify", "{}")

        ' A 404 returns just the code as text, with one error notification and no result message,
        ' even though the type is VerifyCard.
        Assert.Equal("404", result)
        Assert.Equal("Cloud Service Error", _notifications.Single().Title)
        Assert.Empty(_results)
    End Function

    <Fact>
    Public Async Function ACardReplyIsSentToTheScreenAsACard() As Task
        Dim client = Await SignedInClient()
        Dim reply = "{""CardID"":42,""TrackData"":""6001"",""GiftCardAvailableBalance"":12.5,""IsSuccessful"":true}"
        _service.Reply(200, reply)

        Dim result = Await client.PostRequest(DatabaseRoutines.CloudServiceTransactionType.VerifyCard, "api/cards/verify", "{""TrackData"":""6001""}")

        Dim shown = _results.Single()
        Assert.Equal(DatabaseRoutines.CloudServiceTransactionType.VerifyCard, shown.TransactionType)
        Assert.Equal(42, shown.Card.CardID)
        Assert.Equal("6001", shown.Card.TrackData)
        Assert.Equal(12.5, shown.Card.GiftCardAvailableBalance)
        ' A VerifyCard reply fills Card and leaves GiftTransaction empty, while Results keeps the
        ' raw reply with its quotes.
        Assert.Null(shown.GiftTransaction)
        Assert.Equal(reply, shown.Results)
        ' The returned text removes every double quote in the reply, not just the surrounding
        ' ones.
        Assert.Equal("Success (code 200): " & reply.Replace("""", ""), result)
    End Function

    <Fact>
    Public Async Function AGiftTransactionReplyIsMarkedSuccessfulOnItsCard() As Task
        Dim client = Await SignedInClient()
        _service.Reply(200, "{""TransactionId"":7,""Amount"":20.0,""Card"":{""CardID"":42,""IsSuccessful"":false}}")

        Await client.PostRequest(DatabaseRoutines.CloudServiceTransactionType.GiftTransaction, "api/gifttransaction", "{}")

        Dim shown = _results.Single()
        Assert.Equal(7, shown.GiftTransaction.TransactionId)
        ' The reply's nested card has IsSuccessful false, so true here means the client marks it
        ' successful itself. Same shows that Card is the transaction's own card object.
        Assert.True(shown.Card.IsSuccessful)
        Assert.Same(shown.GiftTransaction.Card, shown.Card)
    End Function
End Class
