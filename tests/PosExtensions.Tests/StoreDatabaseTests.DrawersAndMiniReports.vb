Imports LormeTia
Imports PosExtensions
Imports PosExtensions.Manager.DrawerReset

''' <summary>
''' The drawer reset report and the mini reports on the store database: each tax counted once in
''' the open orders total, every open payment of a drawer listed whoever took it, one heading over
''' the driver deposits, and a refunds report that lists refunds but not plain voids.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function OpenOrdersTotalCountsEachOfTheThreeTaxesOnce() As Task
        Dim before = Await ManagerCashDrawers.OpenOrdersTotal(False)
        Dim orderId = Await SaveOrder(2, 2)
        Using db As New AppDBContext()
            Dim ticket = db.Tickets.Single(Function(x) x.TicketId = orderId)
            ticket.Subtotal = 10 : ticket.Discount = 0 : ticket.DeliveryCharge = 0 : ticket.SurchargeAmount = 0 : ticket.GratuityAmount = 0
            ticket.Tax1 = 1 : ticket.Tax2 = 0.5 : ticket.Tax3 = 0.25
            Await db.SaveChangesAsync()
        End Using

        Assert.Equal(11.75, (Await ManagerCashDrawers.OpenOrdersTotal(False)) - before, 2)
    End Function

    <Fact>
    Public Async Function DrawerReportListsAPaymentTakenByAnotherUserAndHeadsTheDriverDepositsOnce() As Task
        ' Drawer 7 of station 9, which no other case uses.
        Dim orderId = Await SaveOrder(2, 2)
        Using db As New AppDBContext()
            db.Transactions.Add(New Transaction With {.TicketId = orderId, .TransactionTypeId = Enums.PaymentMethods.Cash, .Amount = 9.71, .AmountTendered = 9.71, .UserId = 1,
                                .TerminalId = 9, .CashDrawerId = 7, .Void = False, .Archived = False, .DrawerReset = False, .DrawerResetId = 0,
                                .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()})
            Await db.SaveChangesAsync()
        End Using
        For Each amount In {20.0, 30.0}
            Assert.True(Await EmployeeBanking.AddDeposit(New EmployeeBankDepositInfo With {.IsDriverDeposit = True, .Amount = amount, .UserInfo = New User With {.UserId = 2}, .CashDrawerId = 7, .PosStationId = 9}))
        Next

        Dim summary = Await ManagerCashDrawers.CashDrawerResetSummary(7, False, "POS", "START", "DRAWER", "DRAWER REPORT", "START AMOUNT", New MiniReportHeaderText(), 9, 100, True, False, False)

        Dim report = summary.CashDrawerReport
        Assert.Contains("#" & orderId, report)
        Assert.Equal(1, report.Split("DRIVER DEPOSITS (+)").Length - 1)
    End Function

    <Fact>
    Public Async Function RefundsReportListsTheRefundedOrderButNotAPlainVoid() As Task
        Dim voidedId = Await SaveOrder(1, 2)
        Assert.True(Await Manager.EndOfDay.ManagerEndOfDay.VoidOrder(voidedId, 1))
        ' A plain void has no refund: RefundId 0, as the voids report reads it.
        Using db As New AppDBContext()
            db.Tickets.Single(Function(x) x.TicketId = voidedId).RefundId = 0
            Await db.SaveChangesAsync()
        End Using
        Dim refundedId = Await SaveOrder(1, 2)
        Dim refundId = Await OrderEntry.SaveRefund(New Refund With {.TicketId = refundedId, .RefundAmount = 9.71, .UserId = 1, .TerminalId = 1, .CashDrawerId = 1, .RowGuid = Guid.NewGuid()})
        Assert.True(refundId > 0)
        Assert.True(Await OrderEntry.RefundVoidOrder(refundedId, refundId, 1))

        Dim report = Await MiniReports.RefundsReport(True, "", "", "", "", False, New MiniReportHeaderText(), False, False, False)

        Assert.Contains("# " & refundedId & " ", report.ReportText)
        Assert.DoesNotContain("# " & voidedId & " ", report.ReportText)
    End Function

End Class
