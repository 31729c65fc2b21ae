Imports LormeTia
Imports PosExtensions

''' <summary>
''' Mini reports on the store database: the transaction details report of the manager screen
''' still comes back when a transaction was taken by a user who has since been disabled.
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

End Class
