' Supplies customer data for screens: a pick-list of customers, a capped customer listing with
' phone and street, and spending statistics for one customer from its tickets. Each method opens
' its own database access, builds its result in memory and returns it. Any exception is logged
' under the method's name and turns into a Nothing result, so callers must handle Nothing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class _customerInfo

  ''' <summary>
  ''' The inner join yields one entry per detail row, keyed by CustomerDetailsId, not CustomerId.
  ''' Customers whose first and last names are both empty are left out.
  ''' </summary>
  Public Shared Async Function CustomerFilterCombo(phoneFormatSettings As PhoneFormatSettings) As Task(Of IEnumerable(Of DescriptionIntegerValuePair))
    Try

      Dim customerList As New List(Of DescriptionIntegerValuePair)
      Using db As New AppDBContext
        Dim customers = Await db.Database.SqlQuery(Of CustomerComboList)(
          "Select CustomerDetails.CustomerDetailsId, Customers.LastName, Customers.FirstName, Customers.PhoneNumber " &
          "From Customers INNER Join  CustomerDetails On Customers.CustomerId = CustomerDetails.CustomerId " &
          "Where (Len(Customers.FirstName) > 0) Or (Len(Customers.LastName) > 0) Order By Customers.LastName").ToListAsync

        ' Value 0 is the "All Customers" entry at the head of the list, ahead of every real
        ' customer.
        Dim newItem As New DescriptionIntegerValuePair With {.Value = 0}
        newItem.Description = Await _translations.TranStr(eScreenID.ScreenGeneric, "All Customers")
        customerList.Add(newItem)
        newItem = Nothing
        For Each customer In customers
          ' Trim removes only the outer spaces left by empty parts; an empty first name still
          ' leaves a double space inside.
          customerList.Add(New DescriptionIntegerValuePair With {.Value = customer.CustomerDetailsId, .Description = Trim($"{customer.LastName} {customer.FirstName} {FormatPhoneCallerId(customer.PhoneNumber, phoneFormatSettings)}")})
        Next

      End Using
      Return customerList

    Catch ex As Exception
      ex.WriteErrorLog("CustomerFilterCombo")
      Return Nothing
    End Try
  End Function

  Public Shared Async Function CustomersListAll(recordCount As Integer, phoneFormatSettings As PhoneFormatSettings) As Task(Of IEnumerable(Of CustomerNameAddressPhoneInfo))
    Try
      Dim customerList As New List(Of CustomerNameAddressPhoneInfo)
      Using db As New AppDBContext
        ' recordCount caps the rows after sorting by last name.
        Dim customers = Await (From c In db.Customers
                               Order By c.LastName
                               Take recordCount).ToListAsync()
        For Each customer In customers
          customerList.Add(New CustomerNameAddressPhoneInfo With {
                           .Phone = FormatPhoneCallerId(customer.PhoneNumber, phoneFormatSettings),
                           .Name = Trim($"{customer.LastName} {customer.FirstName}"),
                           .AddressStreet = db.CustomerDetails.Where(Function(x) x.CustomerId = customer.CustomerId).Select(Function(x) x.Street).DefaultIfEmpty("").FirstOrDefault(),
                           .CustomerId = customer.CustomerId
                           })
        Next
      End Using
      Return customerList
    Catch ex As Exception
      ex.WriteErrorLog("CustomersListAll")
      Return Nothing
    End Try
  End Function

  Public Shared Async Function GetCustomerStatistics(customerId As Integer) As Task(Of CustomerStatisticsInfo)
    Try
      Dim strSQL As String = String.Empty
      Dim info As New CustomerStatisticsInfo

      Dim customerDetailIds = Await GetCustomerDetailIds(customerId)
      Dim whereClause As String = ""
      ' For detail ids 5 and 7 this builds " CustomerDetailsId = 5 Or  CustomerDetailsId = 7 Or ".
      For Each detailId In customerDetailIds
        whereClause &= $" CustomerDetailsId = {detailId} Or "
      Next
      ' Cutting three characters drops the trailing "Or ". With no ids the string stays empty, and
      ' " 1 = 0 " makes the query match no tickets.
      whereClause = If(Len(whereClause) > 3, Left(whereClause, Len(whereClause) - 3), " 1 = 0 ")

      ' An order's value is Subtotal plus the three taxes minus Discount, and the same expression
      ' feeds the sum, minimum and maximum.
      strSQL = "SELECT SUM(Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 - Tickets.Discount) AS TotalSpent, COUNT(Tickets.TicketId) AS OrderCount, "
      strSQL &= "MAX(Tickets.TimeDateStamp) AS LastOrder, MIN(Tickets.TimeDateStamp) As CustomerSince, "
      strSQL &= "MIN(Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 - Tickets.Discount) AS MinimumOrder, "
      strSQL &= "MAX(Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 - Tickets.Discount) AS MaximumOrder, Sum(LoyaltyCardBonus) As SumLoyaltyCardBonus "
      strSQL &= $"From Tickets Where {whereClause}"
      Dim sqlConn As New SqlConnection(ConnectionString.ConnString(False))
      sqlConn.Open()
      Dim sqlComm As New SqlCommand(strSQL, sqlConn)
      Dim dRead As SqlDataReader = Await sqlComm.ExecuteReaderAsync()
      ' Aggregates without GROUP BY return one row even when no tickets match, giving NULL sums
      ' and a zero count.
      Do While Await dRead.ReadAsync
        With info
          .CustomerSince = DbHelpers.DateOrDefault(dRead("CustomerSince"), Now)
          .LastOrder = DbHelpers.DateOrDefault(dRead("LastOrder"), Now)
          .TotalSpent = DbHelpers.DoubleOrDefault(dRead("TotalSpent"), 0)
          .OrderCount = DbHelpers.IntOrDefault(dRead("OrderCount"), 0)
          ' The zero-count guard avoids dividing by zero in that no-ticket case.
          .AverageOrder = If(.OrderCount > 0, .TotalSpent / .OrderCount, 0)
          .MinimumOrder = DbHelpers.DoubleOrDefault(dRead("MinimumOrder"), 0)
          .MaximumOrder = DbHelpers.DoubleOrDefault(dRead("MaximumOrder"), 0)
          .LoyaltyBonus = DbHelpers.DoubleOrDefault(dRead("SumLoyaltyCardBonus"), 0)
        End With
      Loop
      sqlComm.Dispose()
      dRead.Close()
      sqlConn.Close()
      sqlConn.Dispose()
      Return info
    Catch ex As Exception
      ex.WriteErrorLog("GetCustomerStatistics")
      Return Nothing
    End Try
  End Function

End Class
