' Adds card, payment and loyalty rows straight through the entity context, then checks what the
' card, chart and loyalty helpers do with them. The two private helpers return generated ids, so
' each test can find its own rows again after the call under test. Each helper opens and disposes
' its own context, so its row is saved before the next step reads it.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' Card payments and the sales charts on the store database: voiding one card payment voids only
''' its own payment row, the current card transactions list keeps to its user and leaves out
''' voided rows, the daily sales chart gives a day without orders an average of 0, and a loyalty
''' card's redeemed total counts every redemption.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>
    ''' Inserts an unvoided or voided card transaction for the given order, type, user and amount,
    ''' with fixed card details, neither archived nor captured. Returns the id that SaveChangesAsync
    ''' filled in.
    ''' </summary>
    Private Shared Async Function CardTransaction(orderId As Integer, transactionTypeId As Integer, userId As Integer, amount As Double, isVoid As Boolean) As Task(Of Integer)
        Using db As New AppDBContext()
            ' The order id goes into both TicketId and OrderId.
            Dim row As New CreditCardTransaction With {.TicketId = orderId, .OrderId = orderId, .TransactionTypeId = transactionTypeId, .UserId = userId,
                .TxAmount = amount, .Gratuity = 0, .Card4 = "1234", .CardIssuer = "VISA", .Void = isVoid, .Archived = False, .Captured = False, .TimeDateStamp = Now}
            db.CreditCardTransactions.Add(row)
            Await db.SaveChangesAsync()
            Return row.TransactionId
        End Using
    End Function

    ''' <summary>
    ''' Inserts an unvoided credit payment on the order, tendered exactly, with no gratuity and a
    ''' fresh row GUID, and returns its new id.
    ''' </summary>
    Private Shared Async Function CardPayment(orderId As Integer, amount As Double) As Task(Of Integer)
        Using db As New AppDBContext()
            Dim row As New Transaction With {.TicketId = orderId, .TransactionTypeId = Enums.PaymentMethods.Credit, .Amount = amount, .AmountTendered = amount, .GratuityAmount = 0,
                .BankCheckNumber = 1234, .Void = False, .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()}
            db.Transactions.Add(row)
            Await db.SaveChangesAsync()
            Return row.TransactionId
        End Using
    End Function

    <Fact>
    Public Async Function VoidingOneCardPaymentVoidsOnlyItsOwnPaymentRow() As Task
        Dim orderId = Await SaveOrder(1, 2)
        Dim five = Await CardPayment(orderId, 5)
        Dim other = Await CardPayment(orderId, 4.71)
        ' A card sale of 5 matches the payment of 5 but not the one of 4.71, so voiding it should
        ' reach only the first.
        Dim sale = Await CardTransaction(orderId, 1, 1, 5, False)

        Assert.True(Await CreditCards.VoidCreditCardTransaction(sale, False, False))

        Using db As New AppDBContext()
            ' Only the payment whose amount matches is voided; the 4.71 payment stays as it was.
            Assert.True(db.Transactions.Single(Function(x) x.TransactionId = five).Void)
            Assert.False(db.Transactions.Single(Function(x) x.TransactionId = other).Void)
        End Using
    End Function

    <Fact>
    Public Async Function CurrentCardTransactionsOfAUserLeaveOutOtherUsersAndVoidedRefunds() As Task
        Dim orderId = Await SaveOrder(1, 2)
        Dim mine = Await CardTransaction(orderId, 1, 1, 6, False)
        Dim othersRefund = Await CardTransaction(orderId, 2, 2, 7, False)
        ' Both type 2 rows must stay off the list for user 1: one belongs to user 2, the other is
        ' already voided.
        Dim voidedRefund = Await CardTransaction(orderId, 2, 1, 8, True)

        Dim listed = (Await CreditCards.CreditCardCurrentTransactionsList(False, 1)).Select(Function(x) x.TransactionId).ToList()

        Assert.Contains(mine, listed)
        Assert.DoesNotContain(othersRefund, listed)
        Assert.DoesNotContain(voidedRefund, listed)
    End Function

    <Fact>
    Public Async Function DailySalesChartAveragesADayWithoutOrdersAsZero() As Task
        ' The database is new today, so yesterday has no orders.
        Dim yesterday = (Await ChartData.ChartSalesByDay(1, False, New DateTime(2000, 1, 1, 0, 0, 0), False)).First()

        ' A day with no orders has a count and a total of 0, and its average is 0 rather than the
        ' result of dividing by zero.
        Assert.Equal(0, yesterday.OrderCount)
        Assert.Equal(0.0, yesterday.TotalSales)
        Assert.Equal(0.0, yesterday.OrderAverage)
    End Function

    <Fact>
    Public Async Function LoyaltyCardStatusCountsEveryRedemptionNotOnlyTheListedTwenty() As Task
        Using db As New AppDBContext()
            ' Adds 21 redemptions of 1 on one card, one more than the history list holds.
            For i = 1 To 21
                db.LoyaltyCardTransactions.Add(New LoyaltyCardTransaction With {.LoyaltyCardId = 9451, .TicketId = 1, .Amount = 1, .UserId = 1, .TimeDateStamp = Now, .Void = False})
            Next
            Await db.SaveChangesAsync()
        End Using

        Dim card = Await _loyalty.LoyaltyCardStatus(Enums.eLoyaltyCardMethod.PointsRedeemed, 0, 9451, False)

        ' The history is cut at 20 rows, while the redeemed money sums all 21 amounts.
        Assert.Equal(20, card.LoyaltyCardRedeemedHistory.Count)
        Assert.Equal(21.0, card.MoneyRedeemed)
    End Function

End Class
