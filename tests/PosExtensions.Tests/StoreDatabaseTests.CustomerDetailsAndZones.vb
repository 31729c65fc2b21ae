Imports LormeTia
Imports PosExtensions

''' <summary>
''' Customer look-ups and tables on the store database: looking up a phone number that no customer
''' has finds nothing and saves no customer detail row, and a table in use carries the total of
''' its open order.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Async Function LookingUpAnUnknownPhoneSavesNoCustomerDetail() As Task
        Dim before As Integer
        Using db As New AppDBContext()
            before = db.CustomerDetails.Where(Function(x) x.CustomerId = 0).Count()
        End Using

        Dim found = Await _customerInfo.GetCustomerByPhone("(555) 019-8765", False, Nothing, 0, False, "Sale", "Payment", "Order")

        Assert.Null(found)
        Using db As New AppDBContext()
            Assert.Equal(before, db.CustomerDetails.Where(Function(x) x.CustomerId = 0).Count())
        End Using
    End Function

    <Fact>
    Public Async Function ATableInUseCarriesItsOpenOrdersTotal() As Task
        Dim tableId = (Await OrderAtANewTable("92", 0.56)).TableId

        Dim inUse = (Await SeatingChartHelpers.TablesInUseList()).Single(Function(x) x.SeatingChartDetailsId = tableId)
        Assert.Equal(7.56, inUse.OrderTotal, 2)
    End Function

End Class
