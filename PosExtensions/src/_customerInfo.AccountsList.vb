' Loads customer accounts and the customer name behind an order from SQL Server.
' GetCustomerAccountsList reads the account rows and turns each into a CustomerAccount, awaiting
' per-account lookups for transactions, balance, last use, customer name and creator name. It then
' sorts the list by display name. CustomerNameFromOrderId follows a ticket through its customer
' details to the customer's first and last name. Both functions log exceptions and return a
' fallback instead of throwing.
Imports LormeTia
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Partial Public Class _customerInfo

#Region "Check CustomerId()"


#Region "Get Customer Account List From Db"

  ''' <summary>
  ''' Retrieves all customer account table info as a list/collection.
  ''' </summary>
  ''' <param name="saleText"></param>
  ''' <param name="paymentText"></param>
  ''' <param name="orderText"></param>
  ''' <param name="availableText"></param>
  ''' <param name="isBackOffice"></param>
  ''' <returns></returns>
  Public Shared Async Function GetCustomerAccountsList(saleText As String, paymentText As String, orderText As String,
                                                       availableText As String,
                                                       Optional isBackOffice As Boolean = False) _
    As Task(Of IEnumerable(Of CustomerAccount))

    ' The list is filled row by row and sorted before it is returned.
    Dim customerAccountsList As New List(Of CustomerAccount)
    Dim sqlQuery As String

    Try

      sqlQuery = "Select * From CustomerAccounts"
      ' Front-of-house callers see only enabled accounts, where Disable is 0 or NULL; back office
      ' sees every account, including disabled ones.
      If Not isBackOffice Then
        sqlQuery = sqlQuery & " Where (Disable = 0) Or (Disable Is Null)"
      End If
      Using Connection As New SqlConnection(ConnectionString.ConnString(False))
        Connection.Open()
        Using Command As New SqlCommand(sqlQuery, Connection)
          Using Reader = Await Command.ExecuteReaderAsync
            While Await Reader.ReadAsync
              Dim customerAccountInfo As New CustomerAccount
              With customerAccountInfo
                .CustomerAccountId = Common.DbHelpers.IntOrDefault(Reader.Item("CustomerAccountId"), 0)
                .CustomerAccountIdSettleScreenText = $"ACCT #{ .CustomerAccountId}"
                .CustomerId = Common.DbHelpers.IntOrDefault(Reader.Item("CustomerId"), 0)
                .Disable = Common.DbHelpers.BoolOrDefault(Reader.Item("Disable"), False)
                .DisableReason = Common.DbHelpers.StringOrDefault(Reader.Item("DisableReason"), String.Empty)
                .MaximumValue = Common.DbHelpers.DoubleOrDefault(Reader.Item("MaximumValue"), 0)
                ' A NULL creation date falls back to the current time, so the text and the expiry
                ' default below always have a value.
                .DateCreated = Common.DbHelpers.DateOrDefault(Reader.Item("DateCreated"), Now)
                .DateCreatedText = FormatDateTime(.DateCreated.Value, DateFormat.ShortDate)
                ' A NULL expiry defaults to one year after creation; an account created on day D
                ' with no expiry shows D plus 365 days.
                .DateExpires = Common.DbHelpers.DateOrDefault(Reader.Item("DateExpires"), DateAdd(DateInterval.Day, 365, .DateCreated.Value))
                .DateExpiresText = FormatDateTime(.DateExpires.Value, DateFormat.ShortDate)
                .RequireSwipe = Common.DbHelpers.BoolOrDefault(Reader.Item("RequireSwipe"), False)
                .CardSwipe = Common.DbHelpers.IntOrDefault(Reader.Item("CardSwipe"), 0)
                .CardBarcode = Common.DbHelpers.StringOrDefault(Reader.Item("CardBarcode"), "")
                .UserId = Common.DbHelpers.IntOrDefault(Reader.Item("UserId"), 0)
                .CardNumber = Common.DbHelpers.StringOrDefault(Reader.Item("CardNumber"), String.Empty)
                ' The three caption strings are passed through so each transaction can be labelled
                ' by its kind.
                Dim transactionsInfo As IEnumerable(Of CustomerAccountTransaction) _
                    = Await GetCustomerAccountTransactionsInfo(.CustomerAccountId, saleText, paymentText, orderText)
                .TransactionsInfo = New ObjectModel.ObservableCollection(Of CustomerAccountTransaction)(transactionsInfo)
                .BalanceDue = Await GetCustomerAccountBalance(.CustomerAccountId)
                ' Remaining credit never goes negative: a limit of 500 with a balance of 200
                ' leaves 300, while a balance of 620 gives 0 rather than -120.
                .RemainingAmount = If(.MaximumValue - .BalanceDue > 0, .MaximumValue - .BalanceDue, 0)
                .RemainingAmountSettleScreenText = $"{FormatCurrency(.RemainingAmount)} {availableText}"
                .LastUsed = Await GetCustomerAccountLastUse(.CustomerAccountId)
                Dim customerName As String = Await GetCustomerFullName(.CustomerId.GetValueOrDefault)
                ' Outside back office the account ID is appended, for example "Name [ID 12]". This
                ' also makes entries for the same customer distinct when sorted.
                .CustomerNameText =
                  $"{customerName}{If(Not isBackOffice, $" [ID {.CustomerAccountId}]", "")}"
                .CustomerName = customerName
                .CreatedBy = Await Utilities.MiscUtilities.UserFullNameFirstLast(.UserId.GetValueOrDefault)
                Dim paymentStatus As String = ""
                ' The sign of the balance picks the status: 25 gives the currency of 25 followed
                ' by "Due". -10 gives the currency of 10 followed by "(Overpaid)", because
                ' Math.Abs drops the sign. 0 gives the paid-in-full text.
                Dim balance As Double = Await GetCustomerAccountBalance(.CustomerAccountId)
                If balance > 0 Then
                  paymentStatus = $"{FormatCurrency(Math.Abs(CDec(balance)))} Due"
                ElseIf balance < 0 Then
                  paymentStatus = $"{FormatCurrency(Math.Abs(CDec(balance)))} (Overpaid)"
                Else
                  paymentStatus = $"Paid In Full {FormatCurrency(0)} Due"
                End If
                .PaymentStatus = paymentStatus
              End With
              customerAccountsList.Add(customerAccountInfo)
            End While
            Command.Dispose()
            Reader.Close()
            Connection.Close()
            Connection.Dispose()
          End Using
        End Using
      End Using

      ' The order follows CustomerNameText, so in front-of-house mode two accounts with the same
      ' customer name are ordered by the ID suffix.
      customerAccountsList.Sort(Function(x, y) x.CustomerNameText.CompareTo(y.CustomerNameText))
      Return customerAccountsList

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Any failure in the query or the per-account lookups yields Nothing rather than a partial
      ' or empty list, so callers must check for Nothing.
      Return Nothing
    End Try
  End Function
#End Region


  ''' <summary>
  ''' Get Customer Name by using Order Id
  ''' </summary>
  ''' <param name="orderId"></param>
  ''' <returns></returns>
  Public Shared Async Function CustomerNameFromOrderId(orderId As Integer) As Task(Of String)
    Dim customerName As String
    Dim sqlQuery As String
    Try
      ' Starts empty so that a ticket with no matching customer returns an empty string.
      customerName = String.Empty
      sqlQuery = "Select  Customers.FirstName, Customers.LastName From Tickets Inner Join "
      sqlQuery = sqlQuery & "CustomerDetails ON Tickets.CustomerDetailsId = CustomerDetails.CustomerDetailsId INNER JOIN "
      sqlQuery = sqlQuery & "Customers ON CustomerDetails.CustomerId = Customers.CustomerId "
      ' The ticket ID is sent as a parameter rather than concatenated into the SQL text.
      sqlQuery = $"{sqlQuery} Where Tickets.TicketId = @orderId"
      Using Connection As New SqlConnection(ConnectionString.ConnString(False))
        Connection.Open()
        Using Command As New SqlCommand(sqlQuery, Connection)
          Command.Parameters.AddWithValue("@orderId", orderId)
          Using Reader = Await Command.ExecuteReaderAsync
            ' If the joins yield several rows, each overwrites the name, so the last row read
            ' wins.
            While Await Reader.ReadAsync
              customerName = $"{Common.DbHelpers.StringOrDefault(Reader.Item("FirstName"), "")} "
              customerName = $"{customerName}{Common.DbHelpers.StringOrDefault(Reader.Item("LastName"), "")}"
            End While
            Command.Dispose()
            Reader.Close()
            Connection.Close()
            Connection.Dispose()
          End Using
        End Using
      End Using
      ' Trim removes the separating space when the last name is empty, and leaves an empty string
      ' when no row was found.
      Return Trim(customerName)
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' On error a fixed message is returned in place of a name, so callers cannot tell it apart
      ' from a real name by type alone.
      Return "Customer Lookup Error"
    End Try
  End Function

#End Region

End Class
