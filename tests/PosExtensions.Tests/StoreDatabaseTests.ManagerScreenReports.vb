Imports LormeTia
Imports PosExtensions

''' <summary>
''' The manager screen's reports and the bar specials on the store database: the non-cash tips
''' detail leaves out a tip whose payment end of day has archived, and a bar special saved
''' without a name still returns its new id.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function NonCashTipsDetailLeavesOutAnArchivedPaymentOfAnOpenOrder() As Task
        Dim userId As Integer
        Using db As New AppDBContext()
            Dim tara As New User With {.FirstName = "Tara", .LastName = "Tipped", .LoginId = 7171, .PermissionId = 2, .Disable = False}
            db.Users.Add(tara)
            Await db.SaveChangesAsync()
            userId = tara.UserId
            Dim ticket As New Ticket With {.UserId = userId, .TerminalId = 71, .OrderTypeId = 1, .Guests = 1, .Subtotal = 40, .Tax1 = 0, .Tax2 = 0, .Tax3 = 0, .Discount = 0,
                           .SurchargeAmount = 0, .DeliveryCharge = 0, .GratuityAmount = 0, .Void = False, .Archived = False, .Settled = False, .DelayOrder = False,
                           .Combined = False, .Split = 1, .CustomerName = "", .Notes = ""}
            db.Tickets.Add(ticket)
            Await db.SaveChangesAsync()
            ' The open order keeps a card payment of yesterday, archived by end of day, and one of today.
            For Each row In {(Tip:=6.0, Archived:=True), (Tip:=4.0, Archived:=False)}
                db.Transactions.Add(New Transaction With {.TicketId = ticket.TicketId, .TransactionTypeId = Enums.PaymentMethods.Credit, .Amount = 20, .AmountTendered = 20, .GratuityAmount = row.Tip,
                                    .BankCheckNumber = 1234, .UserId = userId, .Void = False, .Archived = row.Archived, .TimeDateStamp = Now, .RowGuid = Guid.NewGuid()})
            Next
            Await db.SaveChangesAsync()
        End Using

        Dim report = (Await New MiniReportsManagerScreen(New MiniReportHeaderText()).NonCashGratuitiesDetailReport()).ReportText

        Dim block = report.Substring(report.IndexOf("USER #" & userId & vbCrLf))
        Dim totalLine = block.Substring(0, block.IndexOf(vbCrLf & vbCrLf))
        Assert.EndsWith(": " & FormatCurrency(4.0), totalLine)
    End Function

    <Fact>
    Public Async Function BarSpecialSavedWithoutANameReturnsItsNewId() As Task
        Dim special As New BarMenuSpecial With {.SpecialName = Nothing, .SpecialTypeNumeric = 1, .BarCategoryId = 1, .BarItemId = 1, .StartTime = Today.AddHours(16),
            .EndTime = Today.AddHours(18), .DayOfWeek = 1, .PriceMethod = 1, .Amount = 1.5, .ApplyDiscountOptionals = False, .ShowOnList = True, .Disable = False}

        Dim id = Await OrderEntry.InsertBarMenuSpecialAndReturnID(special)

        Assert.True(id > 0)
        Using db As New AppDBContext()
            Assert.Equal("", db.BarMenuSpecials.Single(Function(x) x.SpecialPriceId = id).SpecialName)
        End Using
    End Function

End Class
