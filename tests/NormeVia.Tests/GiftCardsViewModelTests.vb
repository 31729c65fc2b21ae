Imports DataService.Tests
Imports NormeVia.ViewModels.GiftCards

''' <summary>
''' Gift cards through the gift card screen's buttons, kept in the store's own database (a card is
''' activated with its amount on an order to settle, value is added to it and sold, its status is
''' shown and printed, cash out looks it up) or at the cloud service (its stand-in,
''' stubs/CloudService: activated, value added, balance and transactions, status slip, deactivated).
''' </summary>
<Collection("Desktop")>
Public Class GiftCardsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>Presses the buttons in order, as the screen's buttons and number pad send them.</summary>
    Private Shared Sub Press(cards As GiftCardsViewModel, ParamArray buttons As String())
        For Each button In buttons
            cards.MainButtonCommand.Execute(button)
        Next
    End Sub

    ''' <summary>A card of the store's own, sold with this amount as the screen's activation saves it.</summary>
    Private Async Function LocalCard(track As String, amount As Double) As Task
        Await Service.Client.SaveNewGiftCardAndReturnOrderId(New LormeTia.GiftCard With {.GiftCardStripe = track, .UserId = 1, .GiftCardTypeID = LormeTia.Enums.eGiftCardTypeID.Both, .Expires = Now.AddDays(365)}, amount)
    End Function

    <Fact>
    Public Async Function ActivateThenAddValue_KeepsTheBalanceAndSellsEachAmountOnAnOrder() As Task
        Dim cards = Await Open(Function() New GiftCardsViewModel())
        Await cards.InitialSetup()

        Press(cards, "giftcardactivate", "giftcardnumber", "7", "7", "0", "1", "100", "giftcardamount", "2", "5", "0", "0", "100", "continue")
        Await Until(Function() cards.SettleButtonVisible)
        Dim soldOn = cards.ActiveGiftCardInfo.SettleOrderId.Value
        Assert.Equal(25, cards.ActiveGiftCardInfo.RemainingAmount.Value, 2)
        Assert.Equal(25, (Await Service.Client.LoadOrderToSettle(soldOn, False)).OrderTotal.Value, 2)

        Press(cards, "giftcardaddvalue", "giftcardnumber", "7", "7", "0", "1", "100", "giftcardamount", "1", "0", "0", "0", "100", "continue")
        Await Until(Function() cards.SettleButtonVisible AndAlso cards.ActiveGiftCardInfo.SettleOrderId <> soldOn)
        Assert.Equal(35, cards.ActiveGiftCardInfo.RemainingAmount.Value, 2)
        ' PosExtensions' start amount is the card's first load.
        Assert.Equal(25, cards.ActiveGiftCardInfo.StartAmount.Value, 2)
        Assert.Equal(10, (Await Service.Client.LoadOrderToSettle(cards.ActiveGiftCardInfo.SettleOrderId.Value, False)).OrderTotal.Value, 2)

        ' Settle opens the order that sells the value on the settle screen.
        Press(cards, "giftcardsettle")
        Dim settle = ServiceReferences.SettleScreenRef()
        Await Until(Function() settle.CurrentOrder IsNot Nothing AndAlso settle.CurrentOrder.OrderId = cards.ActiveGiftCardInfo.SettleOrderId AndAlso ServiceReferences.MainWindowRef().SettleVisible)
        Assert.Equal(10, settle.CurrentOrder.BalanceDue.Value, 2)
        Assert.True(ServiceReferences.MainWindowRef().SettleVisible)
    End Function

    <Fact>
    Public Async Function Status_ShowsTheBalanceAndPrintsTheCardsSlip() As Task
        Await LocalCard("7702", 20)
        Dim cards = Await Open(Function() New GiftCardsViewModel())
        Await cards.InitialSetup()

        Press(cards, "giftcardstatus", "giftcardnumber", "7", "7", "0", "2", "100", "continue")
        Await Until(Function() cards.GiftCardStatusVisible)
        Assert.Equal(20, cards.ActiveGiftCardInfo.RemainingAmount.Value, 2)

        Press(cards, "printstatus")
        Dim slip = Await Printed("gift card status")
        Assert.Contains("#7702", slip)
        Assert.Contains("CURRENT AMOUNT", slip)
        Assert.Contains(FormatCurrency(20), slip)
    End Function

    <Fact>
    Public Async Function CashOut_ShowsTheCardAndLeavesItsValue() As Task
        Await LocalCard("7703", 15)
        Dim cards = Await Open(Function() New GiftCardsViewModel())
        Await cards.InitialSetup()

        ' The store's own cards have no cash out of their own: the card is looked up and kept.
        Press(cards, "giftcardcashout", "giftcardnumber", "7", "7", "0", "3", "100", "continue")
        Await Until(Function() cards.ActiveGiftCardInfo.GiftCardStripe = "7703")
        Assert.Equal(15, cards.ActiveGiftCardInfo.RemainingAmount.Value, 2)
        Assert.False(cards.SettleButtonVisible)
        Assert.Equal(1, CInt(Scalar("Select Count(*) From GiftCardTransactions Where GiftCardStripe = @p0", "7703")))
    End Function

    <Fact>
    Public Async Function CloudCard_IsActivatedAndTakesValueAtTheCloudService() As Task
        Dim port = FreePort()
        Dim cloud = Global.CloudService.CloudGiftCardService.Build({"--CloudService:Port=" & port, "--CloudService:UserName=store@example.org"})
        Await cloud.StartAsync()
        ' Gift cards go through the cloud service: the store's settings and this station's choice.
        Scalar("Insert Into LocationSettingsStrings (SettingKey, SettingValue) Values (@p0, @p1)", "CloudServiceURL", "http://127.0.0.1:" & port & "/cloudservice2")
        Scalar("Insert Into LocationSettingsStrings (SettingKey, SettingValue) Values (@p0, @p1)", "CloudServiceUserName", "store@example.org")
        Scalar("Insert Into LocationSettingsNumeric (SettingKey, SettingValue) Values (@p0, @p1)", "GiftCardService", 1)
        Dim preferencesBefore = Environment.GetEnvironmentVariable("WELSANEX_PREFERENCES")
        Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", IO.Path.Combine(Service.Folder, "preferences.json"))
        Xamarin.Essentials.Preferences.Set("GiftCardService", "1")
        Try
            Await Store.InitialSetup(True)
            Assert.NotNull(Store.CloudServiceClient)
            Dim cards = Await Open(Function() New GiftCardsViewModel())
            Await cards.InitialSetup()

            Press(cards, "giftcardactivate", "giftcardnumber", "8", "8", "0", "2", "100", "giftcardamount", "3", "0", "0", "0", "100", "continue")
            Await Until(Function() cards.ActiveGiftCardInfo.GiftCardStripe = "8802" AndAlso cards.ActiveGiftCardInfo.RemainingAmount = 30)

            Press(cards, "giftcardaddvalue", "giftcardnumber", "8", "8", "0", "2", "100", "giftcardamount", "1", "0", "0", "0", "100", "continue")
            Await Until(Function() cards.ActiveGiftCardInfo.GiftCardStripe = "8802" AndAlso cards.ActiveGiftCardInfo.RemainingAmount = 40)
            Assert.True(cards.GiftCardStatusVisible)

            ' Its balance and status slip as the cloud service has them, then it is deactivated there.
            Press(cards, "giftcardstatus", "giftcardnumber", "8", "8", "0", "2", "100", "continue")
            Await Until(Function() cards.GiftCardStatusVisible AndAlso cards.ActiveGiftCardInfo.RemainingAmount = 40)
            Assert.Equal({30.0, 10.0}, cards.ActiveGiftCardInfo.GiftCardTransactions.Select(Function(t) t.AddValueAmount.Value))
            Press(cards, "printstatus")
            Dim slip = Await Printed("gift card cloud status")
            Assert.Contains("GIFT CARD #8802", slip)
            Assert.Contains(FormatCurrency(40), slip)
            Press(cards, "deactivate", "giftcardnumber", "8", "8", "0", "2", "100", "continue")
            Await Until(Function() cards.ActiveGiftCardInfo.GiftCardStripe = "8802" AndAlso cards.ActiveGiftCardInfo.Disable = True)
        Finally
            Xamarin.Essentials.Preferences.Remove("GiftCardService")
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", preferencesBefore)
            Scalar("Delete From LocationSettingsNumeric Where SettingKey = @p0", "GiftCardService")
            Store.CloudServiceClient = Nothing
            cloud.StopAsync().Wait()
        End Try
    End Function

End Class
