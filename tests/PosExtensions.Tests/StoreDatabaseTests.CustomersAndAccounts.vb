Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions

''' <summary>
''' Customers and house accounts on the store database: statistics of a customer with no address,
''' and the cashier an account sale is logged under.
''' </summary>
Partial Public Class StoreDatabaseTests

    ''' <summary>Runs one statement with @p0, @p1, ...; an Insert may end in a Select of the new id, which is returned.</summary>
    Private Shared Async Function AccountSql(sql As String, ParamArray values As Object()) As Task(Of Integer)
        Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim value = Await cmd.ExecuteScalarAsync()
                Return If(value Is Nothing OrElse IsDBNull(value), 0, CInt(value))
            End Using
        End Using
    End Function

    Private Shared Function NewCustomer(lastName As String) As Task(Of Integer)
        Return AccountSql("Insert Into Customers (LastName, FirstName, PhoneNumber) Values (@p0, 'Hal', ''); Select Cast(SCOPE_IDENTITY() As Int)", lastName)
    End Function

    Private Shared Function NewCustomerAccount(customerId As Integer) As Task(Of Integer)
        Return AccountSql("Insert Into CustomerAccounts (CustomerId, MaximumValue, DateCreated, DateExpires, UserId) Values (@p0, 500, @p1, @p2, 1); Select Cast(SCOPE_IDENTITY() As Int)",
                          customerId, Now, Now.AddDays(365))
    End Function

    <Fact>
    Public Async Function StatisticsOfACustomerWithNoAddressAreEmpty() As Task
        Dim customerId = Await NewCustomer("NoAddressStats")

        Dim stats = Await _customerInfo.GetCustomerStatistics(customerId)

        Assert.NotNull(stats)
        Assert.Equal(0, stats.OrderCount)
        Assert.Equal(0.0, stats.TotalSpent)
    End Function

    <Fact>
    Public Async Function AnAccountSaleIsLoggedUnderItsCashier() As Task
        Dim customerId = Await NewCustomer("CashierLogged")
        Dim accountId = Await NewCustomerAccount(customerId)
        Dim orderId = Await SaveOrder(2, 1)
        ' As the settle screen sends it: the cashier in UserId.
        Dim sale As New CustomerAccountTransaction With {.CustomerAccountId = accountId, .CustomerId = customerId, .UserId = 2, .SaleAmount = 12.5, .DepositAmount = 0, .OrderId = orderId}

        Assert.True(Await _customerInfo.SaveCustomerAccountTransaction(sale, 1))

        Using db As New AppDBContext()
            Dim action = CInt(Enums.eUserAction.AcctTransaction)
            Dim logged = db.EmployeeActionsLog.Single(Function(x) x.TicketId = orderId AndAlso x.ActionId = action)
            Assert.Equal(2, logged.UserId)
        End Using
    End Function

End Class
