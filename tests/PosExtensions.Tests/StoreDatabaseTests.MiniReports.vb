Imports LormeTia
Imports PosExtensions

''' <summary>
''' Mini reports on the store database: the transaction details report of the manager screen
''' still comes back when a transaction was taken by a user who has since been disabled, and the
''' line-item discounts report of a day lists that day's discounted lines only, and the card totals
''' of a day count that day's card payments that end of day has not archived yet.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function TransactionDetailsListsATransactionTakenByADisabledUser() As Task
        ' Drawer 8 of station 47, which no other case uses.
        Dim orderId = Await SaveOrder(2, 2)
        Using db As New AppDBContext()
            Dim former As New User With {.FirstName = "Lee", .LastName = "Gone", .LoginId = 4455, .PermissionId = 2, .Disable = True}
            db.Users.Add(former)
            Await db.SaveChangesAsync()
            db.Transactions.Add(New Transaction With {.TicketId = orderId, .TransactionTypeId = Enums.PaymentMethods.Cash, .Amount = 9.71, .AmountTendered = 9.71, .UserId = former.UserId,
                                .TerminalId = 47, .CashDrawerId = 8, .Void = False, .Archived = False, .DrawerReset = False, .DrawerResetId = 0,
                                .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()})
            Await db.SaveChangesAsync()
        End Using

        Dim report = Await New MiniReportsManagerScreen(New MiniReportHeaderText()).TransactionDetails()

        Assert.NotNull(report)
        Assert.Contains("ORDER " & orderId, report.ReportText)
    End Function

    <Fact>
    Public Async Function LineItemDiscountsOfTheDayLeaveOutYesterdaysOrder() As Task
        Dim orderIds As New List(Of Integer)
        For Each name In {"Cheese Fries", "Onion Rings"}
            Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .Guests = 1, .Subtotal = 9, .Tax1 = 0, .CustomerName = "", .Notes = ""}
            Dim line As New TicketDetail With {.Qty = 1, .ItemName = name, .PriceEach = 10, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 2, .GuestId = 1,
                                               .LineItemDiscountType = 1, .LineItemDiscountValue = 10, .LineItemDiscountAmount = 1}
            orderIds.Add(Await OrderEntry.SaveOrder(order, New List(Of TicketDetail) From {line}, False, 0, False, False, False, False, False))
        Next
        Using db As New AppDBContext()
            db.Tickets.Find(orderIds(1)).TimeDateStamp = Today.AddDays(-1)
            Await db.SaveChangesAsync()
        End Using

        For Each reportDay In {Today, Today.AddDays(-1)}
            Dim report = Await MiniReports.MiniReportBackOffice(Enums.eMiniReportType.LineItemDiscounts, reportDay.ToString(), reportDay.ToString(), Today, False, False, New MiniReportHeaderText(), False, False, False)
            Assert.Equal(reportDay = Today, report.ReportText.Contains("Cheese Fries"))
            Assert.Equal(reportDay <> Today, report.ReportText.Contains("Onion Rings"))
        Next
    End Function

    <Fact>
    Public Async Function CardTotalsOfADayCountItsUnarchivedCardPayment() As Task
        ' A day a month ago, which no other case uses; no card processing is set up.
        Dim reportDay = Today.AddDays(-30)
        Using db As New AppDBContext()
            db.Transactions.Add(New Transaction With {.TicketId = Await SaveOrder(2, 2), .TransactionTypeId = Enums.PaymentMethods.Credit, .Amount = 12.34, .AmountTendered = 12.34, .GratuityAmount = 0,
                                .BankCheckNumber = 77, .UserId = 2, .Void = False, .Archived = False, .TimeDateStamp = reportDay.AddHours(12), .RowGuid = Guid.NewGuid()})
            Await db.SaveChangesAsync()
        End Using

        Dim report = Await MiniReports.MiniReportBackOffice(Enums.eMiniReportType.CreditCardDetailReport, reportDay.ToString(), reportDay.ToString(), Today, False, False, New MiniReportHeaderText(), False, False, False)

        Assert.Contains("TOTAL: " & FormatCurrency(12.34), report.ReportText)
    End Function

End Class
