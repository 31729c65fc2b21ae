' Drives the settle screen's view model against the running data service. Each test saves a
' one-burger order and loads it with InitialSetup and then LoadOrder. It then picks a payment
' method through PaymentMethodSelectedCommand and feeds key codes to that method's pad. Results
' are read back from the Tickets and Transactions tables through Settled and Payment, and from the
' screen's detail texts. Each test waits with Until on one of those conditions before it asserts,
' instead of relying on the command having finished. Tests that add a payment method or currency
' row reload the matching Store list before the screen opens, so the screen sees it.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports NormeVia.ViewModels.Settle

''' <summary>
''' The desktop settle screen: an order is paid through its payment method's panel and pad (cash,
''' cheque, a custom payment method, a house account chosen from the list or by its card's
''' barcode, foreign currency, a gift card and a loyalty card of the store's own database, a
''' manually entered card), and a payment is voided.
''' </summary>
<Collection("Desktop")>
Public Class SettleScreenViewModelTests
    Inherits DesktopStore

    ''' <summary>
    ''' Takes the data service shared by the Desktop collection and hands it to DesktopStore, which
    ''' the tests reach as Service.
    ''' </summary>
    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>A new order of one burger (10.00 and its tax), saved by the service.</summary>
    Private Async Function NewOrder() As Task(Of Integer)
        ' The ticket's own Subtotal and Tax1 match its one line (10.00 and 0.80), so the balance
        ' the screen loads is expected to be 10.80 before any payment.
        Dim order As New Ticket With {.UserId = 1, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 1, .Subtotal = 10, .Tax1 = 0.8, .CustomerName = "", .Notes = ""}
        Dim item As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        ' SaveOrder returns the new ticket's id, which every test uses to find its payment rows.
        Return Await Service.Client.SaveOrder(New SubmitOrderDTO With {.Order = order, .OrderDetails = New List(Of TicketDetail) From {item}, .UserId = 1})
    End Function

    ''' <summary>A new order loaded on the settle screen, as the screen's start loads it.</summary>
    Private Async Function OrderOnTheSettleScreen() As Task(Of SettleScreenViewModel)
        Dim orderId = Await NewOrder()
        ' The screen comes from ServiceReferences through Open, and InitialSetup runs before
        ' LoadOrder. The order id from NewOrder is the first argument of LoadOrder.
        Dim settle = Await Open(Function() ServiceReferences.SettleScreenRef())
        Await settle.InitialSetup()
        Await settle.LoadOrder(orderId, 1, 2, False, 0, False, False)
        Return settle
    End Function

    ''' <summary>
    ''' Executes the keys one at a time and in the order given, so a sequence of key codes reaches
    ''' the pad exactly as typed.
    ''' </summary>
    Private Shared Sub Press(pad As System.Windows.Input.ICommand, ParamArray keys As Integer())
        For Each key In keys
            pad.Execute(key)
        Next
    End Sub

    ''' <summary>
    ''' IsNull makes a ticket with no Settled value count as not settled, so CBool never receives
    ''' DBNull while a test is still waiting.
    ''' </summary>
    Private Shared Function Settled(orderId As Integer) As Boolean
        Return CBool(Scalar("Select IsNull(Settled, 0) From Tickets Where TicketId = @p0", orderId))
    End Function

    ''' <summary>A column of the order's one payment of that method.</summary>
    Private Shared Function Payment(orderId As Integer, method As Integer, column As String) As Object
        ' The column name is joined into the SQL text, so callers may pass an expression such as
        ' IsNull(ExtAuthCode, 0). The query expects one payment of that method on the order.
        Return Scalar("Select " & column & " From Transactions Where TicketId = @p0 And TransactionTypeId = @p1", orderId, method)
    End Function

    <Fact>
    Public Async Function CashWholeAmount_SettlesTheOrderAndGivesTheChange() As Task
        Dim settle = Await OrderOnTheSettleScreen()
        ' Both values are read once, before any key is pressed, so due stays the opening balance
        ' that every later assertion compares against.
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.Cash))
        settle.AmountTenderedNumberPadButtonCommand.Execute(108)

        ' The test waits on the ticket in the database rather than on the command, and asserts
        ' only once the order shows as settled.
        Await Until(Function() Settled(orderId))
        ' The precision argument 2 compares to two decimal places. With a balance of 10.80, Int
        ' gives 10, so 11.00 is expected as tendered while the payment's Amount stays 10.80.
        Assert.Equal(Int(due) + 1, CDbl(Payment(orderId, Enums.PaymentMethods.Cash, "AmountTendered")), 2)
        Assert.Equal(due, CDbl(Payment(orderId, Enums.PaymentMethods.Cash, "Amount")), 2)
    End Function

    <Fact>
    Public Async Function Cheque_KeepsItsNumberAndPaysNoMoreThanTheBalance() As Task
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.Cheque))
        Press(settle.ChequeNumberPadButtonCommand, 99, 4, 2, 299, 2, 0, 0, 0, 100) ' cheque 42 of 20.00

        ' The cheque tendered 20.00 against a 10.80 balance, yet its Amount is the balance, so the
        ' payment never exceeds what was due.
        Await Until(Function() Settled(orderId))
        Assert.Equal(42, CInt(Payment(orderId, Enums.PaymentMethods.Cheque, "BankCheckNumber")))
        Assert.Equal(due, CDbl(Payment(orderId, Enums.PaymentMethods.Cheque, "Amount")), 2)
        Assert.Equal(20.0, CDbl(Payment(orderId, Enums.PaymentMethods.Cheque, "AmountTendered")), 2)
    End Function

    <Fact>
    Public Async Function CustomPaymentMethod_PaysTheBalanceWithItsReference() As Task
        ' The new method gets id 30 and TextFieldEnabled = 1, which is why the custom pad later
        ' takes a reference.
        Scalar("Insert Into TransactionTypes (TransactionTypeId, Description, TransactionType, ButtonPosition, OpenDrawer, Disable, TextFieldEnabled, RowGuid) Values (30, 'Voucher', 'Voucher', 30, 0, 0, 1, @p0)", Guid.NewGuid())
        ' Store.TransactionTypes is refreshed before the screen opens, so the screen's list of
        ' methods includes id 30.
        Store.TransactionTypes = (Await Service.Client.TransactionTypes(False, False, False)).ToList()
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(30)
        Press(settle.CustomPaymentNumberPadCommand, 7, 7, 100) ' its text field takes the reference

        ' IsNull turns a not-yet-written ExtAuthCode into 0, because CInt would throw on DBNull
        ' while the wait is still polling.
        Await Until(Function() Settled(orderId) AndAlso CInt(Payment(orderId, 30, "IsNull(ExtAuthCode, 0)")) = 77)
        Assert.Equal(due, CDbl(Payment(orderId, 30, "Amount")), 2)
    End Function

    ''' <summary>A customer (with an address) with a house account (limit 500) whose card has that barcode.</summary>
    Private Async Function NewAccount(barcode As String) As Task(Of Integer)
        ' The last name and phone carry the barcode, so each test's customer is distinct and the
        ' list filter can single it out.
        Dim customer = Await Service.Client.SaveCustomer(New Customer With {.FirstName = "Ann", .LastName = "Card" & barcode, .PhoneNumber = "555000" & barcode})
        Await Service.Client.SaveCustomerDetail(New CustomerDetail With {.CustomerId = customer.CustomerId, .StreetNumber = "", .Street = "1 Main St", .City = "", .PostalCode = ""})
        ' SaveNewCustomerAccount returns the account id, which the tests compare with the screen's
        ' selection.
        Return Await Service.Client.SaveNewCustomerAccount(New CustomerAccount With {.CustomerId = customer.CustomerId, .MaximumValue = 500, .CardBarcode = barcode, .UserId = 1, .RowGuid = Guid.NewGuid()})
    End Function

    <Fact>
    Public Async Function CustomerAccount_IsChargedTheBalanceAndItsStatementPrints() As Task
        Dim accountId = Await NewAccount("4101")
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.CustomerAccount))
        settle.CustomerAccountsFilterText = "CARD4101" ' typed on the list's keyboard
        ' The wait requires the filtered list to hold exactly this one account before it is
        ' selected by id.
        Await Until(Function() settle.CustomerAccountsListFiltered.Count = 1 AndAlso settle.CustomerAccountsListFiltered(0).CustomerAccountId = accountId)
        settle.CustomerAccountSelectedCommand.Execute(accountId)
        settle.CustomerAccountTransactionNumberPadButtonCommand.Execute(100)

        ' Row 4 shows the amount charged. The assertion after it expects Row 5 to show the limit
        ' left, for example 500 − 10.80 = 489.20.
        Await Until(Function() Settled(orderId) AndAlso settle.PaymentDetailsRow4DetailsText = FormatCurrency(due))
        Assert.Equal(due, CDbl(Scalar("Select SaleAmount From CustomerAccountTransactions Where CustomerAccountId = @p0 And TicketId = @p1", accountId, orderId)), 2)
        ' The account transaction is recorded under the order's cashier, read from
        ' CurrentOrder.CashierUserId.
        Assert.Equal(settle.CurrentOrder.CashierUserId.Value, CInt(Scalar("Select UserId From CustomerAccountTransactions Where CustomerAccountId = @p0 And TicketId = @p1", accountId, orderId)))
        Assert.Equal(FormatCurrency(500 - due), settle.PaymentDetailsRow5DetailsText)

        ' The statement reads up to the current minute (its dates have no seconds): the sale is moved two minutes back.
        Scalar("Update CustomerAccountTransactions Set TimeDateStamp = DATEADD(minute, -2, GETDATE()) Where CustomerAccountId = @p0", accountId)
        ' Completing the transaction is what makes the statement print. It runs only after the
        ' timestamp shift, so the statement includes the sale.
        settle.TransactionCompleteCommand.Execute(5)
        ' Printed looks up the printout by its title, and the sale line names the order id.
        Assert.Contains("ORDER " & orderId & " SALE", Await Printed("Customer Account #" & accountId))
    End Function

    <Fact>
    Public Async Function CustomerAccountCard_ScannedSelectsItsAccountForTheBalance() As Task
        Dim accountId = Await NewAccount("4202")
        Dim settle = Await OrderOnTheSettleScreen()
        ' The accounts are loaded explicitly here, before the barcode lookup.
        Await settle.LoadCustomerAccounts()
        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.CustomerAccount))

        ' GetCustomerAccountByBarcode is called without Await, so the assertions read the
        ' selection straight after it.
        settle.GetCustomerAccountByBarcode("4202")

        Assert.Equal(accountId, settle.SelectedCustomerAccount.CustomerAccountId)
        Assert.True(settle.CustomerAccountTransactionVisible)
        ' Nothing has been charged yet, so the amount offered is the whole balance and Row 5 still
        ' shows the full 500 limit.
        Assert.Equal(FormatCurrency(settle.CurrentOrder.BalanceDue), settle.CustomerAccountTransactionTotalWithGratuityText)
        Assert.Equal(FormatCurrency(500), settle.PaymentDetailsRow5DetailsText)
    End Function

    <Fact>
    Public Async Function ForeignCurrency_IsTenderedAtItsRate() As Task
        ' An exchange rate of 2 means two units of this currency make one local unit.
        Scalar("Insert Into ForeignCurrency (ExchangeRate, Abbreviation, CurrencyName, Symbol, Country, ShowOnReceipt) Values (2, 'DUO', 'Duo', 'D', 'Duoland', 0)")
        Dim currencyId = CInt(Scalar("Select ForeignCurrencyId From ForeignCurrency Where Abbreviation = 'DUO'"))
        ' Store.ForeignCurrencies is reloaded before the screen opens, so the new currency can be
        ' selected by its id.
        Store.ForeignCurrencies = (Await Service.Client.ForeignCurrencyList(False)).ToList()
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.ForeignCurrency))
        settle.ForeignCurrencySelectedCommand.Execute(currencyId)
        Press(settle.AmountTenderedNumberPadButtonCommand, 3, 0, 0, 0, 100) ' 30.00 of it, two to the local unit

        Await Until(Function() Settled(orderId))
        ' 30.00 of the currency at rate 2 is stored as 15.00 tendered locally. With a 10.80
        ' balance, the local change shown is 4.20.
        Assert.Equal(15.0, CDbl(Payment(orderId, Enums.PaymentMethods.ForeignCurrency, "AmountTendered")), 2)
        Assert.Equal(due, CDbl(Payment(orderId, Enums.PaymentMethods.ForeignCurrency, "Amount")), 2)
        Assert.Equal(FormatCurrency(15 - due), settle.ForeignExchangeChangeDueLocalText)
    End Function

    <Fact>
    Public Async Function GiftCard_PaysWhatItHoldsAndLeavesTheRestDue() As Task
        ' The final argument, 5, is the value the card holds, and the test later checks it as the
        ' card's maximum.
        Await Service.Client.SaveNewGiftCardAndReturnOrderId(New GiftCard With {.GiftCardStripe = "6601", .UserId = 1, .GiftCardTypeID = Enums.eGiftCardTypeID.GiftCardOnly, .Expires = Now.AddYears(1)}, 5)
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.GiftCard))
        Press(settle.IDEntryNumberPadCommand, 6, 6, 0, 1, 100) ' the card's id, checked in the store's database
        ' The wait requires both the card's stripe in Row 1 and a maximum of 5.00 (less than the
        ' balance) before tendering.
        Await Until(Function() settle.PaymentDetailsRow1DetailsText = "6601" AndAlso settle.GiftCardMaximumAmountTendered = 5)
        settle.AmountTenderedNumberPadButtonCommand.Execute(100) ' the card's 5.00, as offered

        ' Only part of the balance is paid, so the order stays unsettled. The wait is on the
        ' balance dropping from 10.80 to 5.80.
        Await Until(Function() Math.Abs(settle.CurrentOrder.BalanceDue.Value - (due - 5)) < 0.005)
        Assert.Equal(5.0, CDbl(Payment(orderId, Enums.PaymentMethods.GiftCard, "Amount")), 2)
        ' The payment's BankCheckNumber holds the id of the card's sale row in
        ' GiftCardTransactions, which ties the two together.
        Assert.Equal(Scalar("Select TransactionId From GiftCardTransactions Where GiftCardStripe = '6601' And SaleAmount = 5"), Payment(orderId, Enums.PaymentMethods.GiftCard, "BankCheckNumber"))
        ' Value added minus value spent is 0, so the card's 5.00 is used up.
        Assert.Equal(0.0, CDbl(Scalar("Select Sum(AddValueAmount) - Sum(SaleAmount) From GiftCardTransactions Where GiftCardStripe = '6601'")), 2)
    End Function

    <Fact>
    Public Async Function GiftCard_PaysPartOfTheBalanceWithTheAmountTendered() As Task
        Await Service.Client.SaveNewGiftCardAndReturnOrderId(New GiftCard With {.GiftCardStripe = "6602", .UserId = 1, .GiftCardTypeID = Enums.eGiftCardTypeID.GiftCardOnly, .Expires = Now.AddYears(1)}, 20)
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.GiftCard))
        Press(settle.IDEntryNumberPadCommand, 6, 6, 0, 2, 100)
        ' The card holds 20.00, more than the 10.80 balance, so the offered maximum is the balance
        ' itself.
        Await Until(Function() settle.PaymentDetailsRow1DetailsText = "6602" AndAlso Math.Abs(settle.GiftCardMaximumAmountTendered - due) < 0.005)
        Press(settle.AmountTenderedNumberPadButtonCommand, 99, 4, 0, 0, 100) ' 4.00 of the balance offered

        ' After 4.00 is paid, 6.80 stays due, and both the Amount and AmountTendered are 4.00.
        Await Until(Function() Math.Abs(settle.CurrentOrder.BalanceDue.Value - (due - 4)) < 0.005)
        Assert.Equal(4.0, CDbl(Payment(orderId, Enums.PaymentMethods.GiftCard, "Amount")), 2)
        Assert.Equal(4.0, CDbl(Payment(orderId, Enums.PaymentMethods.GiftCard, "AmountTendered")), 2)
    End Function

    <Fact>
    Public Async Function LoyaltyCard_RedeemsWhatItEarned() As Task
        Dim cardId = Await Service.Client.SaveNewLoyaltyCard("5505", 1, 0)
        ' An earlier, already settled order carrying a LoyaltyCardBonus of 3 on this card gives it
        ' 3.00 to redeem. NewOrder is awaited inside the argument list.
        Scalar("Update Tickets Set Settled = 1, LoyaltyCardId = @p0, LoyaltyCardBonus = 3 Where TicketId = @p1", cardId, Await NewOrder())
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.LoyaltyCard))
        Press(settle.IDEntryNumberPadCommand, 5, 5, 0, 5, 100)
        ' The amount pad becomes visible only once the card has been looked up, and only then is
        ' the card's maximum read.
        Await Until(Function() settle.AmountTenderedVisible)
        Assert.Equal(3.0, settle.LoyaltyCardMaximumAmountTendered, 2)
        Press(settle.AmountTenderedNumberPadButtonCommand, 3, 0, 0, 100)

        Await Until(Function() Math.Abs(settle.CurrentOrder.BalanceDue.Value - (due - 3)) < 0.005)
        Assert.Equal(3.0, CDbl(Payment(orderId, Enums.PaymentMethods.LoyaltyCard, "Amount")), 2)
        ' The redemption is also written to LoyaltyCardTransactions under this order.
        Assert.Equal(3.0, CDbl(Scalar("Select Amount From LoyaltyCardTransactions Where LoyaltyCardId = @p0 And TicketId = @p1", cardId, orderId)), 2)
    End Function

    <Fact>
    Public Async Function ManualCard_SavesItsAuthCodeAndGratuity() As Task
        Dim settle = Await OrderOnTheSettleScreen()
        Dim orderId = settle.CurrentOrder.OrderId.Value, due = settle.CurrentOrder.BalanceDue.Value

        settle.PaymentMethodSelectedCommand.Execute(CInt(Enums.PaymentMethods.Credit))
        Press(settle.CreditManualNumberPadButtonCommand, 5, 1, 2, 199, 2, 0, 0, 100) ' auth code 512, gratuity 2.00

        ' The wait includes the auth code, so the payment row is complete before Amount and
        ' GratuityAmount are read.
        Await Until(Function() Settled(orderId) AndAlso CInt(Payment(orderId, Enums.PaymentMethods.Credit, "IsNull(ExtAuthCode, 0)")) = 512)
        Assert.Equal(due, CDbl(Payment(orderId, Enums.PaymentMethods.Credit, "Amount")), 2)
        Assert.Equal(2.0, CDbl(Payment(orderId, Enums.PaymentMethods.Credit, "GratuityAmount")), 2)
    End Function

    <Fact>
    Public Async Function VoidedPayment_NoLongerCountsAndTheBalanceIsDueAgain() As Task
        Dim settle = Await OrderOnTheSettleScreen()
        Dim due = settle.CurrentOrder.BalanceDue.Value
        ' The cash payment is saved through the service directly, not through the pad.
        Dim status = Await Service.Client.SaveTransaction(Enums.PaymentMethods.Cash, due, due, 0, 0, settle.CurrentOrder, 1, False, False, 0, 0, 0)
        ' Reloading the order after the direct save puts that payment in the screen's
        ' TransactionsList.
        Await settle.LoadOrder(settle.CurrentOrder.OrderId.Value, 1, 2, False, 0, False, False)
        Assert.True(status.IsSettled)

        settle.TransactionVoidCommand.Execute(status.TransactionId)
        ' Single requires the list to hold exactly one transaction. The void takes two steps: this
        ' command shows the confirmation, and the next one confirms it.
        Await Until(Function() settle.TransactionsList.Single().TransactionVoidConfirmVisible)
        settle.TransactionVoidConfirmCommand.Execute(status.TransactionId)

        ' After the void, the ticket is no longer settled and the balance returns to the full
        ' amount that was paid.
        Await Until(Function() Not Settled(settle.CurrentOrder.OrderId.Value) AndAlso Math.Abs(settle.CurrentOrder.BalanceDue.Value - due) < 0.005)
        Assert.True(CBool(Scalar("Select Void From Transactions Where TransactionId = @p0", status.TransactionId)))
        ' The voided row keeps its Void flag, and its ExtendedInfo begins with VOID.
        Assert.StartsWith("VOID", CStr(Scalar("Select ExtendedInfo From Transactions Where TransactionId = @p0", status.TransactionId)))
    End Function

End Class
