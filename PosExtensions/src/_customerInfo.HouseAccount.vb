' Builds a plain-text receipt-printer report of one house account and returns it as a single
' string. It first prints a header and the account details, read through a join to the customer.
' It then opens a second connection to list non-void transactions from a start date up to now,
' followed by the account balance and a timestamp. The balance comes from a separate lookup, so it
' covers the whole account and not only the listed rows. Any exception is logged, and the caller
' gets a short error message string instead of the report.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Partial Public Class _customerInfo

    Public Shared Async Function HouseAccountTransactionReport(ByVal customerAccountId As Integer, ByVal startDate As Date, ByVal previous60DaysOnly As Boolean) As Task(Of String)
        Try
            Dim ReportString As String = String.Empty
            Dim accountBalance As Double = 0
            Dim mReportText As String = String.Empty
            mReportText = ChrW(27) & "@" 'reset printer
            '
            Dim miniReportHeaderText = Await GetMiniReportHeaderText()
            mReportText &= MiniReportHeader(miniReportHeaderText, "CUSTOMER ACCOUNT TRANSACTIONS", "")
            '
            Dim sqlString = String.Empty
            ' Because of the inner join, an account whose customer row is missing yields no rows,
            ' and the details block is left out of the report entirely.
            sqlString = "SELECT CustomerAccounts.CustomerAccountId, CustomerAccounts.DateCreated, CustomerAccounts.DateExpires, "
            sqlString &= "CustomerAccounts.CustomerId, Customers.PhoneNumber, CustomerAccounts.MaximumValue "
            sqlString &= "FROM (CustomerAccounts INNER JOIN Customers ON CustomerAccounts.CustomerId = Customers.CustomerId) "
            sqlString &= "Where CustomerAccounts.CustomerAccountId = @customerAccountId"
            Dim connect As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            connect.Open()
            Dim customerAccountDatareader As SqlClient.SqlDataReader
            Dim cmd As New SqlClient.SqlCommand(sqlString, connect)
            cmd.Parameters.AddWithValue("@customerAccountId", customerAccountId)
            customerAccountDatareader = Await cmd.ExecuteReaderAsync
            Try
                While Await customerAccountDatareader.ReadAsync
                    mReportText &= vbLf
                    ' The formatted name is cut to 20 characters so it fits beside its label on
                    ' one line.
                    mReportText &= ExpandLineRpt("NAME: ", Left(Await FormatCustomerNameFromCustomerId(Convert.ToInt32(customerAccountDatareader("CustomerId")), False), 20)) & vbLf
                    mReportText &= ExpandLineRpt("PHONE: ", customerAccountDatareader("PhoneNumber")) & vbLf
                    mReportText &= ExpandLineRpt("ACCOUNT ID: ", Convert.ToString(customerAccountId)) & vbLf
                    mReportText &= ExpandLineRpt("CUSTOMER ID: ", Convert.ToString(customerAccountDatareader("CustomerId"))) & vbLf
                    mReportText &= ExpandLineRpt("START DATE: ", Convert.ToDateTime(customerAccountDatareader("DateCreated")).ToShortDateString) & vbLf
                    mReportText &= ExpandLineRpt("VALID THROUGH: ", Convert.ToDateTime(customerAccountDatareader("DateExpires")).ToShortDateString) & vbLf
                    mReportText &= ExpandLineRpt("ACCOUNT LIMIT: ", FormatCurrency(customerAccountDatareader("MaximumValue"))) & vbLf
                    mReportText &= vbLf
                    mReportText &= vbLf
                End While
            Finally
                ' Cleanup sits in Finally so the first connection is closed even if reading a
                ' field throws, before the second query opens its own connection.
                cmd.Dispose()
                customerAccountDatareader.Close()
                connect.Close()
                connect.Dispose()
            End Try
            '
            If previous60DaysOnly Then
                ' This replaces whatever start date the caller passed, counting back 60 days from
                ' the current moment, including its time of day.
                startDate = DateAdd(DateInterval.Day, -60, Now)
            End If
            '
            'get the current account balance of this account
            accountBalance = Await GetCurrentCustomerAccountBalance(customerAccountId)
            '
            sqlString = "Select * From CustomerAccountTransactions Where Void = 0 And CustomerAccountId = @customerAccountId" _
            & " And TimeDateStamp >= " & DateChar() & CalculateStartTime(startDate, startDate) & DateChar() _
            & " And TimeDateStamp <= " & DateChar() & StandardDate(Now()) & DateChar()
            ' The date range is embedded as literal text wrapped by DateChar. The lower bound
            ' comes from CalculateStartTime and the upper bound is the current time; only the
            ' account id is passed as a parameter.
            connect = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            connect.Open()
            cmd = New SqlClient.SqlCommand(sqlString, connect)
            cmd.Parameters.AddWithValue("@customerAccountId", customerAccountId)
            Dim dr = Await cmd.ExecuteReaderAsync
            Try
                ' With no rows in range, the report shows a single notice and omits the balance
                ' footer, even if the account still owes money.
                If dr.HasRows Then
                    mReportText &= CenterLineRpt("TRANSACTIONS SINCE " & startDate.ToShortDateString, 40) & vbCrLf
                    '
                    While Await dr.ReadAsync
                        ' A positive SaleAmount is a charge printed with a minus sign; anything
                        ' else is treated as a payment and shows DepositAmount with a plus sign.
                        ' For example, SaleAmount 12.50 prints as -12.50 in currency format, and
                        ' SaleAmount 0 with DepositAmount 20 prints as +20.00.
                        If Convert.ToDouble(dr("SaleAmount")) > 0 Then
                            mReportText &= ExpandLineRpt("ORDER " & dr("TicketId").ToString & " SALE", "  -" & FormatCurrency(dr("SaleAmount")))
                        Else
                            mReportText &= ExpandLineRpt("ORDER " & dr("TicketId").ToString & " PAYMENT", "  +" & FormatCurrency(dr("DepositAmount")))
                        End If
                        mReportText &= vbLf
                    End While
                    'show this one last
                    mReportText &= vbLf
                    mReportText &= SingleUnderline()
                    mReportText &= vbLf
                    ' A positive balance is money owed; a negative one is flipped to positive and
                    ' shown as an overpayment, so -5 prints as OVER-PAYED 5.00 in currency format.
                    If accountBalance > 0 Then
                        mReportText &= PrintStoreInfo(" CURRENT BALANCE DUE: " & FormatCurrency(accountBalance))
                    ElseIf accountBalance < 0 Then
                        mReportText &= PrintStoreInfo(" OVER-PAYED: " & FormatCurrency(-1 * accountBalance))
                    Else
                        mReportText &= PrintStoreInfo("NO BALANCE DUE")
                    End If
                    mReportText &= SingleUnderline()
                    mReportText &= vbLf
                    '
                Else
                    mReportText &= vbLf
                    mReportText &= PrintStoreInfo("NO TRANSACTIONS SINCE " & startDate.ToShortDateString)
                    mReportText &= vbLf
                End If
            Finally
                cmd.Dispose()
                dr.Close()
                connect.Close()
                connect.Dispose()
            End Try
            '
            mReportText &= vbLf
            mReportText &= PrintStoreInfo("CURRENT AS OF " & Now.ToShortDateString & " " & Now.ToShortTimeString)
            ReportString = mReportText
            Return ReportString
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning text rather than rethrowing lets a caller print or show the result without
            ' its own error handling.
            Return "house account transactions report error"
        End Try
    End Function

End Class
