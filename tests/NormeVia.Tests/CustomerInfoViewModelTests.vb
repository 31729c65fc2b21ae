Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports NormeVia.ViewModels.CustomerInfo

''' <summary>
''' The customer screen's panels that only the desktop shows, driven through
''' CustomerInfoViewModel's commands against the data service: order history and re-order, the
''' house account, an e-mail to the customer, and the distance from the store (Google's stand-in).
''' </summary>
<Collection("Desktop")>
Public Class CustomerInfoViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>The customer screen with a new customer at this address loaded (no editor shown).</summary>
    Private Async Function Customer(lastName As String, phone As String, street As String) As Task(Of CustomerInfoViewModel)
        Dim saved = Await Service.Client.SaveCustomer(New Customer With {.FirstName = "Al", .LastName = lastName, .PhoneNumber = phone, .Email = lastName.ToLower() & "@example.org", .TaxExempt = False, .CustomerSince = Now})
        Dim detail = Await Service.Client.SaveCustomerDetail(New CustomerDetail With {.CustomerId = saved.CustomerId, .StreetNumber = "", .Street = street, .City = "", .PostalCode = ""})
        Dim screen = Await Open(Function() New CustomerInfoViewModel())
        ' What the screen does when the start tells the screens to read their settings.
        Await screen.InitialSetup()
        ' The screen is loaded by the address's id, not the customer's.
        Await screen.LoadCustomer(detail.CustomerDetailsId, False)
        Return screen
    End Function

    <Fact>
    Public Async Function C4_HistoryListsTheOrdersNewestFirstAndReordersOne() As Task
        Dim screen = Await Customer("Story", "5558889999", "5 Elm St")
        Dim orderIds As New List(Of Integer)
        For Each name In {"Burger", "Fries"}
            ' CustomerDetailsId ties each order to the loaded address, so both orders show in its
            ' history.
            Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 3, .CustomerDetailsId = screen.SelectedCustomerDetail.CustomerDetailsId, .Guests = 1, .Subtotal = 18, .Tax1 = 0, .CustomerName = "", .Notes = ""}
            Dim item As New TicketDetail With {.Qty = 1, .ItemName = name, .PriceEach = 18, .TaxRateId = 0, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
            ' Ids are kept in save order, so orderIds(1) is the newer order.
            orderIds.Add(Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1}))
        Next

        ' The history panel fills after a service call, so its visibility is awaited before the
        ' list is read.
        screen.MainButtonCommand.Execute("history")
        Await Until(Function() screen.OrderHistoryVisible)
        ' Newest first: the second order saved comes before the first.
        Assert.Equal({orderIds(1), orderIds(0)}, screen.OrderHistoryList.Select(Function(x) x.Order.OrderId))
        Assert.EndsWith(" " & orderIds(1), screen.OrderHistoryList(0).Order.OrderTypeText)
        Assert.Equal(18.0, CDbl(screen.OrderHistoryList(0).Order.OrderTotal), 2)

        ' Order entry as the start sets it up (its menus, combos and settings).
        Dim entry = ServiceReferences.OrderEntryRef()
        Await entry.InitialSetup()
        ' Order entry is hidden first so that the wait below only passes once the reorder shows it
        ' again.
        ServiceReferences.MainWindowRef().OrderEntryVisible = False
        screen.ReorderButtonCommand.Execute(orderIds(0))
        Await Until(Function() ServiceReferences.MainWindowRef().OrderEntryVisible)
        Dim items = entry.GuestCheckList.SelectMany(Function(x) x.OrderItems).ToList()
        ' The burger is there as a new line with no saved detail id (0), and nothing from the
        ' other order came with it.
        Assert.Contains(items, Function(x) x.ItemName = "Burger" AndAlso x.TicketDetailsId = 0)
        Assert.DoesNotContain(items, Function(x) x.ItemName = "Fries")
    End Function

    <Fact>
    Public Async Function C5_ABlockedCustomerIsUnblockedAndStaysShown() As Task
        ' An earlier customer's second address puts the address ids ahead of the customer ids.
        Dim early = Await Customer("Early", "5552220000", "1 King St")
        ' The checks on SelectedCustomer.CustomerId below can then tell a customer id from an
        ' address id.
        Await Service.Client.SaveCustomerDetail(New CustomerDetail With {.CustomerId = early.SelectedCustomer.CustomerId, .StreetNumber = "", .Street = "2 King St", .City = "", .PostalCode = ""})
        Dim screen = Await Customer("Stone", "5552223333", "7 Oak Rd")
        Dim id = screen.SelectedCustomer.CustomerId
        ' BlockCustomer is awaited, so the database is read at once; the unblock below goes
        ' through a command and has to be waited for.
        Await screen.BlockCustomer("no show")
        Assert.True(CBool(Scalar("Select IsBlocked From Customers Where CustomerId = @p0", id)))
        Assert.Equal(id, screen.SelectedCustomer.CustomerId)

        screen.MainButtonCommand.Execute("unblock")

        ' IsNull counts a cleared NULL as not blocked, as well as 0.
        Await Until(Function() Not CBool(Scalar("Select IsNull(IsBlocked, 0) From Customers Where CustomerId = @p0", id)))
        Await Until(Function() screen.SelectedCustomer.IsBlocked = False)
        Assert.Equal(id, screen.SelectedCustomer.CustomerId)
    End Function

    <Fact>
    Public Async Function C6_AHouseAccountIsOpenedPaidOnAndItsStatementPrinted() As Task
        Dim screen = Await Customer("House", "5551239876", "9 Bay St")
        screen.MainButtonCommand.Execute("customeraccount")
        screen.MainButtonCommand.Execute("newcustomeraccount")
        ' Both must hold: the new account has an id and the no-account panel has gone.
        Await Until(Function() screen.SelectedCustomer.CustomerAccountInfo.CustomerAccountId > 0 AndAlso Not screen.NoCustomerAccountVisible)
        Dim accountId = screen.SelectedCustomer.CustomerAccountInfo.CustomerAccountId
        Assert.Equal(500.0, CDbl(Scalar("Select MaximumValue From CustomerAccounts Where CustomerAccountId = @p0", accountId)), 2)

        screen.MainButtonCommand.Execute("customeraccountpayment")
        ' These keys come out as a 25.00 payment order, as the Subtotal check below shows.
        For Each key In {"2", "5", "0", "0", "100"}
            screen.CustomerAccountPaymentNumberPadButtonCommand.Execute(key)
        Next
        ' The payment also opens the settle screen, so the test waits for that as well as for the
        ' order id.
        Await Until(Function() screen.CustomerAccountPaymentOrderId > 0 AndAlso ServiceReferences.MainWindowRef().SettleVisible)
        Dim paymentOrder = screen.CustomerAccountPaymentOrderId
        Assert.Equal(25.0, CDbl(Scalar("Select Subtotal From Tickets Where TicketId = @p0", paymentOrder)), 2)

        ' The statement reads up to the current minute (its dates have no seconds): the payment is moved two minutes back.
        Scalar("Update CustomerAccountTransactions Set TimeDateStamp = DATEADD(minute, -2, GETDATE()) Where CustomerAccountId = @p0", accountId)
        screen.MainButtonCommand.Execute("customeraccountprint")
        ' The statement shows the payment as "ORDER", the payment order's id and "PAYMENT".
        Assert.Contains("ORDER " & paymentOrder & " PAYMENT", Await Printed("Customer Account #" & accountId))
    End Function

    <Fact>
    Public Async Function C7_AnEmailToTheCustomerIsQueuedForTheMailSender() As Task
        Dim screen = Await Customer("Mailer", "5553334444", "3 Oak Rd")
        screen.MainButtonCommand.Execute("email")
        Assert.True(screen.MessageComposeVisible)
        ' The recipient is filled in from the customer's e-mail.
        Assert.Equal("mailer@example.org", screen.EmailSmsMessageRecipient)
        ' What the on-screen keyboard hands back for the subject and the message.
        screen.EmailSmsMessageSubject = "Your order"
        screen.EmailSmsMessageBody = "On its way"
        screen.MainButtonCommand.Execute("sendmessage")
        ' IsSent = 0 shows the message was stored unsent, left for the mail sender to pick up.
        Await Until(Function() CInt(Scalar("Select Count(*) From EmailMessages Where Email = @p0 And Subject = @p1 And Message = @p2 And IsSent = 0", "mailer@example.org", "Your order", "On its way")) = 1)
        Assert.False(screen.MessageComposeVisible)
    End Function

    <Fact>
    Public Async Function C8_TheDistanceToTheCustomerComesFromGooglesStandIn() As Task
        Dim port = FreePort()
        Dim google = Global.TwilioGoogle.TwilioGoogleService.Build({"--TwilioGoogle:Port=" & port})
        Await google.StartAsync()
        ' The previous value is kept so that Finally can put it back.
        Dim urlBefore = Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL")
        Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", "http://127.0.0.1:" & port)
        Try
            ' The store stands at 0 Main St; the stand-in puts each house 0.0001 degrees along it.
            With Store.DeliveryMapSettings
                .DeliveryMapDisplayDistance = True
                .GoogleMapsStartAddressCoordinates = "43.65,-79.38"
                .GoogleMapsTravelMode = "driving"
                .GoogleMapsUnits = "metric"
                .DeliveryMapLocationSuffix = ""
            End With
            Dim screen = Await Customer("Far", "5557778888", "100 Main St")

            screen.MainButtonCommand.Execute("refreshdistanceduration")
            Await Until(Function() screen.SelectedCustomerDetail.Geocode = "43.65,-79.37")
            ' 0.01 degrees of longitude at 43.65 degrees north: 0.8 km, 1 minute at 40 km/h.
            Assert.Equal("0.8 km / 1 min", screen.SelectedCustomerDetail.DistanceDurationText)
            ' The new geocode is also saved on the address row, which the test waits for
            ' separately.
            Await Until(Function() Convert.ToString(Scalar("Select Geocode From CustomerDetails Where CustomerDetailsId = @p0", screen.SelectedCustomerDetail.CustomerDetailsId)) = "43.65,-79.37")

            ' Directions: the screen asks the desktop's map for the way from the store to the
            ' customer, which the map gets from Google's directions (GoogleDirections).
            Dim asked As StandardMessages.ShowCustomerInfoDirectionsMessage = Nothing
            WeakReferenceMessenger.Default.Register(Of StandardMessages.ShowCustomerInfoDirectionsMessage)(Me, Sub(r, m) asked = m)
            Try
                screen.MainButtonCommand.Execute("directions")
                Await Until(Function() asked IsNot Nothing)
            Finally
                WeakReferenceMessenger.Default.Unregister(Of StandardMessages.ShowCustomerInfoDirectionsMessage)(Me)
            End Try
            ' The origin is the store's start coordinates from the map settings set above.
            Assert.Equal("43.65,-79.38", asked.OriginAddress)
            Dim route As GoogleDirectionsResult = Nothing
            Dim directions As New GoogleDirections With {.Origin = asked.OriginAddress, .Destination = asked.DestinationAddress, .TravelMode = "driving"}
            AddHandler directions.DirectionsComplete, Sub(result) route = result
            ' route is read right after this await, so the test expects DirectionsComplete to be
            ' raised before GetDirections finishes.
            Await directions.GetDirections(Store.DeliveryMapSettings.GoogleMapsGeocodingApiKey)
            Assert.Equal("OK", route.status)
            Assert.Equal("0.8 km", route.routes(0).legs.Single().distance.text)
            ' The route ends at the same longitude as the saved geocode, to five places.
            Assert.Equal(-79.37, route.routes(0).legs.Single().end_location.lng, 5)
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", urlBefore)
            google.StopAsync().Wait()
        End Try
    End Function

End Class
