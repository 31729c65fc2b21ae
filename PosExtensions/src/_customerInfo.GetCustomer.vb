' Builds a Customer display object by loading the customer, filling its text fields with zero and
' today's-date defaults, and attaching account info and detail records. When sales data is
' requested, it replaces those defaults with ticket totals summed by raw SQL across all of the
' customer's detail ids. A second function returns the customer's lowest-id detail row, creating
' and saving an empty one if none exists. Both functions log any exception and return Nothing.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports PosExtensions.Common.DbHelpers
Imports Microsoft.VisualBasic

Partial Public Class _customerInfo
    ''' <summary>
    ''' The customer is found through the given details id, which is then used again only to choose
    ''' SelectedCustomerDetail. The function returns Nothing when no customer matches or when any
    ''' step throws.
    ''' </summary>
    Public Shared Async Function GetCustomer(customerDetailsId As Integer, vatTax As Boolean, phoneFormatSettings As PhoneFormatSettings, deliveryMapDistanceLimit As Integer, includeSalesData As Boolean, saleText As String, paymentText As String, orderText As String) As Task(Of Customer)
        Try
            Using db As New AppDBContext
                Dim customerId As Integer = Await CustomerIdFromCustomerDetailsId(customerDetailsId)
                Dim query As Customer = Await db.Customers.Where(Function(x) x.CustomerId = customerId).FirstOrDefaultAsync
                If IsNothing(query) Then
                    Return Nothing
                End If
                ' These defaults remain when sales data is skipped or no positive spend is found:
                ' zero currency, zero orders, and today's short date for both last order and
                ' customer since.
                query.TotalSpentText = 0.ToString("c")
                query.OrderCount = 0
                query.OrderCountText = 0.ToString
                query.LastOrderDateText = Now.ToString("d")
                query.CustomerSinceText = Now.ToString("d")
                query.AverageOrderText = 0.ToString("c")
                ' Trim removes the separating space when a name part is empty, so FirstName "Ann"
                ' with an empty LastName gives "Ann".
                query.FullNameText = Trim($"{query.FirstName} {query.LastName}")
                query.PhoneNumberFormatted = If(Len(query.PhoneNumber) > 0, FormatPhoneCallerId(query.PhoneNumber, phoneFormatSettings), "")
                query.CustomerAccountInfo = Await GetCustomerAccountInfo(customerId, saleText, paymentText, orderText)
                query.CustomerDetails = New ObjectModel.ObservableCollection(Of CustomerDetail)(Await GetCustomerDetails(customerId))
                ' The selected detail is Nothing if the given details id is not among this
                ' customer's details.
                Dim temp = query.CustomerDetails.Where(Function(x) x.CustomerDetailsId = customerDetailsId).FirstOrDefault
                query.SelectedCustomerDetail = temp
                ' The street comes from the first detail in the collection, not from the selected
                ' one.
                Dim tempStreet As String = query.CustomerDetails.FirstOrDefault.Street
                query.FullNamePhoneAddressText = $"{query.FullNameText} {query.PhoneNumberFormatted} {tempStreet}"
                Dim customerDetailIds As IEnumerable(Of Integer) = Await GetCustomerDetailIds(customerId)
                If includeSalesData = True And customerDetailIds.Count > 0 Then
                    Dim sql As String = ""
                    Dim condition As String = ""
                    For Each id As Integer In customerDetailIds
                        ' This builds an OR chain, so ids 4 and 9 give " CustomerDetailsId = 4 Or
                        ' CustomerDetailsId = 9 Or".
                        condition &= " CustomerDetailsId = " & id & " Or"
                    Next
                    ' Cutting the last two characters drops the trailing "Or" and leaves a valid
                    ' WHERE condition.
                    condition = Left(condition, Len(condition) - 2)
                    sql = "SELECT SUM(Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 - Tickets.Discount) AS TotalSpent, COUNT(Tickets.TicketId) AS TotalOrders, "
                    sql &= "MAX(Tickets.TimeDateStamp) AS LastOrder, MIN(Tickets.TimeDateStamp) AS CustomerSince From Tickets "
                    sql &= $"WHERE {condition}"
                    ' With vatTax set, the tax terms are removed from the SUM, so the total
                    ' becomes Subtotal minus Discount.
                    If vatTax Then
                        sql = sql.Replace("+ Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3", String.Empty)
                    End If
                    Using connection As New SqlConnection(ConnectionString.ConnString(False))
                        connection.Open()
                        Using command As New SqlCommand(sql, connection)
                            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
                            While Await reader.ReadAsync
                                ' Only a positive TotalSpent replaces the defaults. This means
                                ' rows were counted, so the average below never divides by zero
                                ' orders.
                                If DoubleOrDefault(reader("TotalSpent"), 0) > 0 Then
                                    query.TotalSpentText = FormatCurrency(reader("TotalSpent"))
                                    query.OrderCount = Convert.ToInt32(reader("TotalOrders"))
                                    query.OrderCountText = reader("TotalOrders").ToString
                                    query.LastOrderDateText = FormatDateTime(Convert.ToDateTime(reader("LastOrder")), DateFormat.ShortDate)
                                    query.CustomerSinceText = FormatDateTime(Convert.ToDateTime(reader("CustomerSince")), DateFormat.ShortDate)
                                    ' As an example, 150 spent over 4 orders gives an average of
                                    ' 37.5, shown as currency.
                                    query.AverageOrderText = FormatCurrency(CDbl(reader("TotalSpent")) / CDbl(reader("TotalOrders")))
                                End If
                            End While
                            reader.Close()
                        End Using
                    End Using
                End If
                Return query
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    'This will add a new CustomerDetail if it doesn't exist.
    Public Shared Async Function DefaultCustomerDetail(customerId As Integer) As Task(Of CustomerDetail)
        Try
            Using db As New AppDBContext
                ' Ordering by CustomerDetailsId makes repeated calls return the same earliest
                ' detail. When none exists, a new detail holding only CustomerId is added and
                ' saved.
                Dim query As CustomerDetail = Await db.CustomerDetails.Where(Function(x) x.CustomerId = customerId).OrderBy(Function(x) x.CustomerDetailsId).FirstOrDefaultAsync
                If query Is Nothing Then
                    query = New CustomerDetail
                    query.CustomerId = customerId
                    db.CustomerDetails.Add(query)
                    Await db.SaveChangesAsync()
                End If
                Return query
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
