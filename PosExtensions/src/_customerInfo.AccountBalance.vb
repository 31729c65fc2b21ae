' Reads customer-related records from the SQL database for the partial _customerInfo class: a
' caller ID log for a date range, an account balance computed from transaction totals, and a full
' account record. Each function opens its own connection with the same connection string, runs one
' parameterized query and maps rows into result objects through the DbHelpers defaulting calls.
' GetCustomerAccountInfo builds on the others, awaiting GetCustomerAccountBalance plus transaction
' and last-use lookups for the account it has just read. Failures are logged and turned into
' Nothing or zero rather than thrown.
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public Class _customerInfo

  ''' <summary>
  ''' Returns entries newest first by LogId; an empty range yields an empty list, while any
  ''' exception yields Nothing, so callers must check for both.
  ''' </summary>
  Public Shared Async Function CallerIdLog(ByVal startDate As Date, ByVal endDate As Date,
                                           ByVal phoneFormatSettings As PhoneFormatSettings) As Task(Of IEnumerable(Of CallerIDLogInfo))
    Dim sqlStmt As String = String.Empty
    Dim CallerIDLogList As New List(Of CallerIDLogInfo)
    Try
      ' Between is inclusive at both ends, so entries stamped exactly at startDate or endDate are
      ' included.
      sqlStmt = "Select * From CallerIdEntries Where TimeDateStamp Between @StartDate And @EndDate Order By LogId Desc"
      Dim conString As String = ConnectionString.ConnString(False)
      Using conn As New SqlConnection(conString)
        conn.Open()
        Using cmd As New SqlCommand(sqlStmt, conn)
          cmd.Parameters.AddWithValue("@StartDate", DateTimeHelpers.StandardDate(startDate))
          cmd.Parameters.AddWithValue("@EndDate", DateTimeHelpers.StandardDate(endDate))
          Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
            Dim i As Integer = 0
            While Await reader.ReadAsync()
              i += 1
              Dim CallerIDLogInfo As New CallerIDLogInfo
              CallerIDLogInfo.CallerIDLogID = DbHelpers.IntOrDefault(reader("LogId"), 0)
              CallerIDLogInfo.CallerIdName = DbHelpers.StringOrDefault(reader("CallerIdName"), "-")
              CallerIDLogInfo.CallerIDLine = DbHelpers.IntOrDefault(reader("CallerIDLine"), 1)
              ' Only a non-empty phone is passed to FormatPhoneCallerId; a null or empty value
              ' shows as a dash like the other missing text fields.
              CallerIDLogInfo.CallerIdPhone = If(DbHelpers.StringOrDefault(reader("CallerIdPhone"), "").Length > 0,
                                                 FormatPhoneCallerId(CStr(reader("CallerIdPhone")), phoneFormatSettings),
                                                 "-")
              Dim dTime As Date = DbHelpers.DateOrDefault(reader("TimeDateStamp"), Now)
              CallerIDLogInfo.CallerIDString = DbHelpers.StringOrDefault(reader("CallerIDString"), "-")
              ' Short date plus 12-hour time, so a stamp of 14:05 renders its time part as 2:05
              ' PM; a null stamp falls back to the current time.
              CallerIDLogInfo.CallerIDDateTime = dTime.ToString("d") & " " & dTime.ToString("h:mm tt")

              CallerIDLogList.Add(CallerIDLogInfo)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return CallerIDLogList
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, "CallerIdLog", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 413)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Balance is total sales minus total deposits over non-voided transactions, so a positive result
  ''' is money owed; sales of 150 and deposits of 40 give 110.
  ''' </summary>
  Public Shared Async Function GetCustomerAccountBalance(customerAccountId As Integer) As Task(Of Double)
    Dim sqlStmt As String = String.Empty
    Dim customerAccountBalance As Double = 0
    Try
      sqlStmt = "Select CustomerAccountTransactions.CustomerAccountId, Sum(CustomerAccountTransactions.SaleAmount) AS SumOfSaleAmount, "
      sqlStmt += "Sum(CustomerAccountTransactions.DepositAmount) AS SumOfDepositAmount From CustomerAccountTransactions "
      ' Grouping by Void and account and keeping only Void=0 for the requested account leaves at
      ' most one row; with no such transactions the loop never runs and 0 is returned.
      sqlStmt +=
        "Group By CustomerAccountTransactions.Void, CustomerAccountTransactions.CustomerAccountId Having (CustomerAccountTransactions.Void=0) And CustomerAccountTransactions.CustomerAccountId = @CustomerAccountId"
      Dim conString As String = ConnectionString.ConnString(False)
      Using conn As New SqlConnection(conString)
        conn.Open()
        Using cmd As New SqlCommand(sqlStmt, conn)
          cmd.Parameters.AddWithValue("@CustomerAccountId", customerAccountId)
          Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

            While Await reader.ReadAsync()
              Dim SumOfSaleAmount As Double = DbHelpers.DoubleOrDefault(reader("SumOfSaleAmount"), 0)
              Dim SumOfDepositAmount As Double = DbHelpers.DoubleOrDefault(reader("SumOfDepositAmount"), 0)
              customerAccountBalance = SumOfSaleAmount - SumOfDepositAmount
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return customerAccountBalance
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, "GetCustomerAccountBalance", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 441)
      ' An error also returns 0, so callers cannot tell it apart from an account with nothing
      ' owed.
      Return 0
    End Try
  End Function

  ''' <summary>
  ''' If no account row exists, the freshly constructed CustomerAccount is returned with its
  ''' defaults rather than Nothing; Nothing means an exception was logged.
  ''' </summary>
  Public Shared Async Function GetCustomerAccountInfo(ByVal customerId As Integer, ByVal saleText As String, ByVal paymentText As String, ByVal orderText As String) As Task(Of CustomerAccount)
    Dim sqlStmt As String = ""
    Dim CustomerAccountInfo As New CustomerAccount
    Try
      sqlStmt = "Select * From CustomerAccounts Where CustomerId = @CustomerId"
      Dim conString As String = ConnectionString.ConnString(False)
      Using conn As New SqlConnection(conString)
        conn.Open()
        Using cmd As New SqlCommand(sqlStmt, conn)
          cmd.Parameters.AddWithValue("@CustomerId", customerId)
          Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
            ' Every row writes into the same object, so if several accounts share the customer id
            ' the last row read wins.
            While Await reader.ReadAsync()
              With CustomerAccountInfo
                .CustomerAccountId = DbHelpers.IntOrDefault(reader("CustomerAccountId"), 0)
                .CustomerId = DbHelpers.IntOrDefault(reader("CustomerId"), 0)
                .Disable = DbHelpers.BoolOrDefault(reader("Disable"), False)
                .DisableReason = DbHelpers.StringOrDefault(reader("DisableReason"), String.Empty)
                .MaximumValue = DbHelpers.DoubleOrDefault(reader("MaximumValue"), 0)
                .DateCreated = DbHelpers.DateOrDefault(reader("DateCreated"), Now)
                .DateCreatedText = FormatDateTime(.DateCreated.Value, DateFormat.ShortDate)
                ' A missing expiry date falls back to the creation date read just above, so the
                ' order of these two assignments matters.
                .DateExpires = DbHelpers.DateOrDefault(reader("DateExpires"), .DateCreated.Value)
                .DateExpiresText = FormatDateTime(.DateExpires.Value, DateFormat.ShortDate)
                .RequireSwipe = DbHelpers.BoolOrDefault(reader("RequireSwipe"), False)
                .CardSwipe = DbHelpers.IntOrDefault(reader("CardSwipe"), 0)
                .CardBarcode = DbHelpers.StringOrDefault(reader("CardBarcode"), "")
                .UserId = DbHelpers.IntOrDefault(reader("UserId"), 0)
                .CardNumber = DbHelpers.StringOrDefault(reader("CardNumber"), String.Empty)
                ' These lookups run while this reader is still open, each keyed by the account id
                ' just read from the current row.
                Dim customerAccountTransactionInfo As IEnumerable(Of CustomerAccountTransaction) =
                    Await GetCustomerAccountTransactionsInfo(.CustomerAccountId, saleText, paymentText, orderText)
                .TransactionsInfo = New ObjectModel.ObservableCollection(Of CustomerAccountTransaction)(customerAccountTransactionInfo)
                .BalanceDue = Await GetCustomerAccountBalance(.CustomerAccountId)
                ' Remaining credit is clamped at zero: a maximum of 500 with a balance of 120
                ' leaves 380, but a balance of 600 leaves 0.
                .RemainingAmount = If((.MaximumValue - .BalanceDue) > 0, (.MaximumValue - .BalanceDue), 0)
                .LastUsed = Await GetCustomerAccountLastUse(.CustomerAccountId)
              End With
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return CustomerAccountInfo
          End Using
        End Using
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, "GetCustomerAccountInfo", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 490)
      Return Nothing
    End Try
  End Function

End Class
