' Wraps an HttpClient for a cloud REST service: it obtains a bearer token with a username and
' password, then sends authorized GET and JSON POST requests. InitialSetup must run first, because
' it builds the client, sets its base address and headers, and fetches the token that GetRequest
' and PostRequest read from _tokenInfo. Results reach the rest of the program in two ways.
' Outcomes and errors are broadcast through WeakReferenceMessenger, and each request method also
' returns a string that holds either the response body or a short status or error text.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports DatabaseRoutines
Imports CloudClient.Messaging
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports SettingsHelpers

Public Class ClientLibrary
    ''' <summary>
    ''' Created only in InitialSetup, so calling GetApiToken, GetRequest or PostRequest before
    ''' InitialSetup finds it unset.
    ''' </summary>
    Private client As HttpClient
    ''' <summary>
    ''' Replaced with a fresh instance on every token request, so a failed request never keeps an
    ''' earlier token.
    ''' </summary>
    Private _tokenInfo As New WebApiAccessToken
    Public Property _cloudSettings As New CloudServiceSettingsInfo

    Public ReadOnly Property AccessToken() As String
        Get
            Return _tokenInfo.access_token
        End Get
    End Property

    Public ReadOnly Property BaseUrl() As String
        Get
            Return _cloudSettings.url
        End Get
    End Property


    Function ValidateCertificate(sender As Object, certification As System.Security.Cryptography.X509Certificates.X509Certificate,
                                 chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        ' Accepts a certificate only when the TLS policy check reported no errors at all.
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Failures while broadcasting are logged instead of rethrown, so reporting an error cannot
    ''' itself end the caller's request path.
    ''' </summary>
    Private Sub ShowConnectionError(message As String)
        Try
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {.Title = "Cloud Service Connection Error",
                .Message = "Cloud service connection error: verify that the computer is online and try again." & Environment.NewLine & Environment.NewLine & message,
                .MessageType = NotificationMessageType.Error})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub AddAuthorizationHeader()
        Try
            ' The header is added only once per HttpClient. A token fetched later does not replace
            ' it until InitialSetup builds a new client.
            If Not client.DefaultRequestHeaders.Contains("Authorization") Then
                client.DefaultRequestHeaders.Add("Authorization", "Bearer " & _tokenInfo.access_token)
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the token's IsValid flag. If any step throws, the error is logged and the function
    ''' returns the Boolean default, False.
    ''' </summary>
    Async Function InitialSetup(cloudSettings As CloudServiceSettingsInfo) As Task(Of Boolean)
        Try
            _cloudSettings = cloudSettings
            ' The 10-second timeout is the only limit on every later request, because PostRequest
            ' passes a token that is never cancelled.
            client = New HttpClient With {.Timeout = TimeSpan.FromSeconds(10)}

            client.BaseAddress = New Uri(_cloudSettings.url)
            client.DefaultRequestHeaders.Add("User-Agent", "Custom")
            client.DefaultRequestHeaders.Accept.Clear()
            ' Both media types are sent in Accept on every request made through this client,
            ' including the token request.
            client.DefaultRequestHeaders.Accept.Add(
                New MediaTypeWithQualityHeaderValue("application/json"))
            client.DefaultRequestHeaders.Accept.Add(
                New MediaTypeWithQualityHeaderValue("application/x-www-form-urlencoded"))
            ' GetApiToken reports its own failures through messages and a returned string, so
            ' success here is judged only by _tokenInfo.IsValid.
            Await GetApiToken()
            Return _tokenInfo.IsValid

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function 'InitialSetup

    Async Function GetApiToken() As Task(Of String)
        Dim Message As String = ""
        Try

            ' The URL check is skipped under a debugger, so any host can be used while debugging.
            If System.Diagnostics.Debugger.IsAttached = False Then
                ' The URL is accepted when its lowercased form contains any one of the listed
                ' fragments. Otherwise the method returns before any network call is made.
                If _cloudSettings Is Nothing OrElse Not _cloudSettings.url.ToLower.Contains("cloud.") AndAlso Not _cloudSettings.url.ToLower.Contains("cloudservice.") AndAlso Not _cloudSettings.url.ToLower.Contains("cloudservice2") AndAlso Not _cloudSettings.url.ToLower.Contains("solririx") Then
                    Return "Invalid cloud service url"
                End If
            End If
            ' The check is case-insensitive. It returns a message without contacting the service,
            ' and it leaves the existing token untouched.
            If _cloudSettings.UserName.ToLower = "test@test.com" Then
                Return "Invalid cloud service username"
            End If

            ' Sends an OAuth-style password grant as form-encoded fields to /Token, which is
            ' resolved against the client's base address.
            Dim tokenrequest = New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)("grant_type", "password"),
                New KeyValuePair(Of String, String)("username", _cloudSettings.UserName),
                New KeyValuePair(Of String, String)("password", _cloudSettings.Password)
            }
            _tokenInfo = New WebApiAccessToken()

            Dim response As HttpResponseMessage = Await client.PostAsync("/Token", New FormUrlEncodedContent(tokenrequest))
            Dim jsonresults As String = Await response.Content.ReadAsStringAsync()
            ' The body is parsed before the invalid_grant check. A response that is not JSON
            ' therefore raises JsonReaderException and is reported as a connection error.
            Dim dynamicobject As JObject = JObject.Parse(jsonresults)

            ' Any body containing invalid_grant is treated as rejected credentials. The method
            ' sends both a user notification and an AuthenticationErrorMessage, and the token
            ' stays invalid with no access token.
            If jsonresults.ToLower.Contains("invalid_grant") Then
                _tokenInfo.IsValid = False
                _tokenInfo.access_token = Nothing
                Message &= vbCrLf & "Access Token Error" & vbCrLf
                Message &= "invalid_grant: " & "The user name or password is incorrect."
                WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With {
                                                                                .MessageType = NotificationMessageType.Error,
                                                                                .Message = Message,
                                                                                .Title = "Cloud Service Authentication Error"})
                WeakReferenceMessenger.Default.Send(Of AuthenticationErrorMessage)(New AuthenticationErrorMessage With
                        {
                        .Message = Message
                        })
                Return Message
            End If
            With _tokenInfo
                .IsValid = True
                ' Each GetValue call assumes the field is present. A missing field makes ToString
                ' throw, and the general catch handles it as a connection error.
                .access_token = dynamicobject.GetValue("access_token").ToString
                .token_type = dynamicobject.GetValue("token_type").ToString
                ' A non-numeric expires_in falls back to 0. With a value of 0, expires becomes the
                ' current time.
                .expires_in = If(IsNumeric(dynamicobject.GetValue("expires_in").ToString), dynamicobject.GetValue("expires_in").ToString, 0)
                .userName = dynamicobject.GetValue("userName").ToString
                ' The expiry is the current local time plus expires_in seconds. For example, 3600
                ' gives a time one hour from now.
                .expires = DateAdd(DateInterval.Second, .expires_in, Now)
                Message &= vbCrLf & "Access Token Granted" & vbCrLf
                Message &= "Username: " & .userName.ToString & vbCrLf
                ' Only the first 50 characters of the token go into the message text.
                Message &= "Access token: " & Left(.access_token.ToString, 50) & "...." & vbCrLf
                Message &= "Token type: " & .token_type.ToString & vbCrLf
                Message &= "Expires: " & .expires.ToString & vbCrLf & vbCrLf
            End With

            WeakReferenceMessenger.Default.Send(Of TokenSuccessfulMessage)(New TokenSuccessfulMessage With
                                                                           {
                                                                           .Message = Message
                                                                        })

            Return Message
        Catch ex As JsonReaderException
            ' All three handlers behave the same way: they show a connection notification and
            ' return the exception text as the result.
            ShowConnectionError(ex.Message)
            Return ex.Message
        Catch ex As HttpRequestException
            ShowConnectionError(ex.Message)
            Return ex.Message
        Catch ex As Exception
            ShowConnectionError(ex.Message)
            Return ex.Message
        End Try

    End Function


    Public Async Function GetRequest(ByVal requestPath As String) As Task(Of String)
        Try
            ' These host checks, and the ones below, return fixed strings instead of throwing. A
            ' caller must tell these apart from a JSON body.
            If _cloudSettings.url.Contains("test.zenrarex.com") Or _cloudSettings.url = "https://zenrarex.com" Then
                Return "invalid url"
            End If
            If _tokenInfo.access_token Is Nothing Then
                Return "invalid access token"
            End If
            ' The lowercased path is searched, so a placeholder store id in any letter case is
            ' refused.
            If requestPath.ToLower.Contains("storeid=xxxx") Then
                Return "invalid store id"
            End If
            AddAuthorizationHeader()
            ' ConfigureAwait(False) means the code after this point may run off the caller's
            ' synchronization context, so it must not touch UI state directly.
            Dim response As HttpResponseMessage = Await client.GetAsync(requestPath).ConfigureAwait(False)
            ' Under a debugger, non-success responses are not raised. Their bodies are returned as
            ' if they were results.
            If Not Debugger.IsAttached Then
                response.EnsureSuccessStatusCode()
            End If

            Dim jsonresults As String = Await response.Content.ReadAsStringAsync()
            Return jsonresults
        Catch ex As Exception
            ' The request path is appended directly after the exception message, with no
            ' separator.
            Return "Get request error: " & ex.Message & requestPath
        End Try
    End Function

    Public Async Function PostRequest(ByVal transactiontype As CloudServiceTransactionType, requestPath As String, request As String) As Task(Of String)

        Try
            Dim s As String
            Dim vbnt As Boolean = _cloudSettings.url.Contains("test.zenrarex.com") Or _cloudSettings.url = "https://zenrarex.com"
            AddAuthorizationHeader()
            ' The body is sent as UTF-8 JSON. The empty CancellationToken never cancels, so the
            ' client timeout is the only limit.
            Dim response As HttpResponseMessage = Await client.PostAsync(requestPath,
                    New StringContent(request, System.Text.Encoding.UTF8, "application/json"),
                    New CancellationToken()).ConfigureAwait(False)
            ' Statuses 404, 401 and 406 are handled below. Any other non-success status raises
            ' HttpRequestException, which is reported through ShowConnectionError and returns the
            ' exception text instead of the body.
            If response.StatusCode <> HttpStatusCode.NotFound AndAlso response.StatusCode <> HttpStatusCode.Unauthorized AndAlso response.StatusCode <> HttpStatusCode.NotAcceptable Then
                response.EnsureSuccessStatusCode()
            End If

            Dim jsonresults As String = Await response.Content.ReadAsStringAsync()

            s = jsonresults

            ' Each transaction type interprets the same body text s in its own way. Types with no
            ' branch here still get the summary string at the end.
            Select Case transactiontype

                Case CloudServiceTransactionType.VerifyCard, CloudServiceTransactionType.ActivateGiftCard,
                        CloudServiceTransactionType.DeactivateCard, CloudServiceTransactionType.PrintStatus,
                        CloudServiceTransactionType.VerifyLoyaltyCard, CloudServiceTransactionType.ActivateLoyaltyCard
                    ' Starts as an empty Card. A success status other than 200 (for example 201)
                    ' is sent on with this empty Card.
                    Dim Card As New Card
                    If response.StatusCode = HttpStatusCode.OK Then
                        Card = JsonConvert.DeserializeObject(Of Card)(s)

                    ElseIf response.StatusCode = HttpStatusCode.NotFound Then
                        Card.IsSuccessful = False
                        Card.ErrorMessage = "404"
                        WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With
                    {
                    .MessageType = NotificationMessageType.Error,
                    .Message = "The cloud service is not reachable. Check your internet connection and the cloud service status at zenrarex.com",
                    .Title = "Cloud Service Error"
                    })
                        ' 404 and 401 return early with just the code. No results message is sent
                        ' for them, and the Card values set above go nowhere.
                        Return "404"

                    ElseIf response.StatusCode = HttpStatusCode.Unauthorized Then
                        Card.IsSuccessful = False
                        Card.ErrorMessage = "Not authorized"
                        WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With
                                        {
                                        .MessageType = NotificationMessageType.Error,
                                        .Message = s,
                                        .Title = "Cloud Service Authentication Error"
                                        })
                        Return "401"

                    ElseIf response.StatusCode = HttpStatusCode.NotAcceptable Then
                        ' A 406 body is read as a Card, so the service is expected to describe the
                        ' refusal in the same shape as a success.
                        Card = JsonConvert.DeserializeObject(Of Card)(s)
                    End If

                    WeakReferenceMessenger.Default.Send(Of CloudClientShowResultsMessage)(New CloudClientShowResultsMessage With
                                                                        {
                                                                        .TransactionType = transactiontype,
                                                                        .Card = Card,
                                                                        .GiftTransaction = Nothing,
                                                                        .LoyaltyTransaction = Nothing,
                                                                        .Results = s
                                                                     })
                Case CloudServiceTransactionType.GiftTransaction
                    Dim GiftCardTransaction As GiftCardTransaction
                    ' The body is deserialized whatever the status. If the result or its Card is
                    ' Nothing, the next property access throws and is reported as a connection
                    ' error.
                    GiftCardTransaction = JsonConvert.DeserializeObject(Of GiftCardTransaction)(s)
                    If response.StatusCode = HttpStatusCode.OK Then
                        GiftCardTransaction.Card.IsSuccessful = True

                    ElseIf response.StatusCode = HttpStatusCode.Unauthorized Then
                        GiftCardTransaction.Card.IsSuccessful = False
                        GiftCardTransaction.Card.ErrorMessage = "Not authorized"

                    ElseIf response.StatusCode = HttpStatusCode.NotFound Then

                    End If

                    WeakReferenceMessenger.Default.Send(Of CloudClientShowResultsMessage)(New CloudClientShowResultsMessage With
                                                                         {
                                                                         .TransactionType = transactiontype,
                                                                         .Card = GiftCardTransaction.Card,
                                                                         .GiftTransaction = GiftCardTransaction,
                                                                         .LoyaltyTransaction = Nothing,
                                                                         .Results = s
                                                                    })

                Case CloudServiceTransactionType.VoidGiftTransaction

                    ' Only 200 and 404 produce a notification. Other handled codes, such as 401
                    ' and 406, pass through silently.
                    If response.StatusCode = HttpStatusCode.OK Then

                        WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With
                                        {
                                        .Title = "Void Transaction Successful",
                                        .Message = "The gift card transaction voided.",
                                        .MessageType = NotificationMessageType.Success
                                        })
                    ElseIf response.StatusCode = HttpStatusCode.NotFound Then
                        WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo With
                                                    {
                                                    .Title = "Void Transaction Error",
                                                    .Message = "An error occurred when voiding the gift card transaction. Please try again." & Environment.NewLine & s,
                                                    .MessageType = NotificationMessageType.Error
                                                   })
                    End If

                Case CloudServiceTransactionType.SendSms

                    If response.StatusCode = HttpStatusCode.OK Then
                        Exit Select

                    ElseIf response.StatusCode = HttpStatusCode.NotFound Then

                    End If

                Case CloudServiceTransactionType.RewardsCardStatus

                    ' The body is parsed whatever the status. IsSuccessful is set only by whether
                    ' the status was exactly 200.
                    Dim Card As LormeTia.RewardsCard = JsonConvert.DeserializeObject(Of LormeTia.RewardsCard)(s)
                    Dim data As New LormeTia.StandardMessages.RewardsCardStatusResult With
                        {
                        .IsSuccessful = If(response.StatusCode = HttpStatusCode.OK, True, False),
                        .Card = Card
                        }
                    WeakReferenceMessenger.Default.Send(Of LormeTia.StandardMessages.RewardsCardStatusResult)(data)

                Case CloudServiceTransactionType.LoyaltyTransaction

                Case CloudServiceTransactionType.Delivery

            End Select

            ' The enum concatenates as its number. For example, a 200 response with body {"id":5}
            ' returns Success (code 200): {id:5}, and a 406 returns Code 406: followed by the body
            ' with all double quotes removed.
            Return Replace("Code " & response.StatusCode, "Code 200", "Success (code 200)") & ": " & Replace(s, Chr(34), "")
        Catch ex As HttpRequestException
            ShowConnectionError(ex.Message)
            Return ex.Message
        Catch ex As Exception
            ShowConnectionError(ex.Message)
            Return ex.Message
        End Try
    End Function
End Class
