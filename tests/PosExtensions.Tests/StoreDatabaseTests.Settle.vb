Imports LormeTia
Imports PosExtensions
Imports PosExtensions.Utilities

''' <summary>
''' The settle rules on the store database: the amount due of an order is its total
''' less the payments not voided, to the cent, and the order is settled once they cover it within a
''' cent.
''' </summary>
Partial Public Class StoreDatabaseTests

    Private Shared Async Function Pay(orderId As Integer, amount As Double, isVoid As Boolean) As Task
        Using db As New AppDBContext()
            db.Transactions.Add(New Transaction With {.TicketId = orderId, .TransactionTypeId = Enums.PaymentMethods.Cash, .Amount = amount, .AmountTendered = amount, .Void = isVoid, .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()})
            Await db.SaveChangesAsync()
        End Using
    End Function

    <Fact>
    Public Async Function AmountDueIsTheTotalLessPaymentsNotVoided_AndTheOrderSettlesWithinACent() As Task
        Dim orderId = Await SaveOrder(1, 2)
        Dim order = Await _settleScreenClasses.LoadOrderToSettle(orderId, False)
        ' 8.99 and its tax 0.72.
        Assert.Equal(9.71, order.Total.Value, 2)
        Assert.Equal(9.71, order.BalanceDue.Value)

        Await Pay(orderId, 5, False)
        Await Pay(orderId, 4.71, True)
        order = Await _settleScreenClasses.LoadOrderToSettle(orderId, False)
        Assert.Equal(4.71, order.BalanceDue.Value)
        Assert.False(Await MiscUtilities.SetOrderStatus(order, False, False))

        ' 4.70 more leaves one cent, which settles the order.
        Await Pay(orderId, 4.7, False)
        order = Await _settleScreenClasses.LoadOrderToSettle(orderId, False)
        Assert.Equal(0.01, order.BalanceDue.Value)
        Assert.True(Await MiscUtilities.SetOrderStatus(order, False, False))
        Using db As New AppDBContext()
            Assert.True(db.Tickets.Single(Function(x) x.TicketId = orderId).Settled)
        End Using
    End Function

End Class
