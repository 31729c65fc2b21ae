' Reads and writes customer account records. One method adds an account through the Entity
' Framework context and returns its generated key. The other two read through raw SQL on a fresh
' connection: one joins the account to its customer to fill an invoice header, and one sums the
' account's unvoided transactions into a balance. The methods share no state and can be called in
' any order, and each catches its own exceptions, logs them and returns a fallback of 0 or Nothing
' instead of throwing.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Public Class CustomerAccounts

    Public Shared Async Function InsertCustomerAccountAndReturnId(customerAccount As CustomerAccount) As Task(Of Integer)
        Try
            Using db As New AppDBContext()
                db.CustomerAccounts.Add(customerAccount)
                ' Saving inserts the row and writes the generated CustomerAccountId back onto the
                ' same object, which is why the key is read from it afterwards rather than from a
                ' query.
                Await db.SaveChangesAsync()
                Return customerAccount.CustomerAccountId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertCustomerAccountAndReturnId", "C:\Users\Developer\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Back Office\Customers\CustomerAccounts.vb", 21)
            ' A failed insert comes back as 0, so callers must treat 0 as "not created" rather
            ' than as a real id.
            Return 0
        End Try
    End Function

    Public Shared Async Function GetCustomerAccountInvoice(customerAccountId As Integer) As Task(Of CustomerAccountInvoiceInfo)
        Try
            ' The object is created before the query, so an account with no matching row still
            ' returns an empty object; only an exception returns Nothing.
            Dim nInvoiceInfo As New CustomerAccountInvoiceInfo
            Dim sSql As String = "SELECT CustomerAccounts.DateExpires, CustomerAccounts.MaximumValue, "
            sSql &= "Customers.CustomerId, Customers.LastName, Customers.FirstName, Customers.Email, Customers.PhoneNumber "
            sSql &= "FROM (CustomerAccounts INNER JOIN Customers ON CustomerAccounts.CustomerId = Customers.CustomerId) "
            ' Because this is an inner join, an account whose CustomerId has no customer row
            ' produces no rows and so the empty result.
            sSql &= "Where (((CustomerAccounts.CustomerAccountId) = @CustomerAccountId)) "
            Dim pConnString As String = ConnectionString.ConnString(False)
            Using dbConn As New SqlConnection(pConnString)
                dbConn.Open()
                Dim SelectCommand As New SqlCommand(sSql, dbConn)
                SelectCommand.Parameters.AddWithValue("@CustomerAccountId", customerAccountId)
                Using myReader As SqlDataReader = Await SelectCommand.ExecuteReaderAsync()
                    ' Every row writes into the same object, so if several rows match, the last
                    ' one read is what is returned.
                    While Await myReader.ReadAsync
                        With nInvoiceInfo
                            ' The address fields come from the customer's default detail, looked
                            ' up by this row's CustomerId with 0 as the fallback id.
                            Dim defaultCustomer As CustomerDetail = Await _customerInfo.DefaultCustomerDetail(IntOrDefault(myReader("CustomerId"), 0))
                            ' The second argument of each OrDefault helper is the fallback for
                            ' that column: the current time for the expiry date, 0 for the maximum
                            ' and an empty string for the text fields.
                            .DateExpires = DateOrDefault(myReader("DateExpires"), Date.Now)
                            .MaximumValue = DoubleOrDefault(myReader("MaximumValue"), 0)
                            .FirstName = StringOrDefault(myReader("FirstName"), "")
                            .LastName = StringOrDefault(myReader("LastName"), "")
                            .EmailAddress = StringOrDefault(myReader("Email"), "")
                            .PhoneNumber = StringOrDefault(myReader("PhoneNumber"), "")
                            .NumberStreet = defaultCustomer.StreetNumber
                            .AddressStreet = defaultCustomer.Street
                            .AddressStreet2 = defaultCustomer.Street2
                            .AddressCity = defaultCustomer.City
                            .AddressRegion = defaultCustomer.Region
                            .AddressPostalCode = defaultCustomer.PostalCode
                        End With
                    End While
                    SelectCommand.Dispose()
                    myReader.Close()
                    dbConn.Close()
                    dbConn.Dispose()
                    Return nInvoiceInfo
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetCustomerAccountInvoice", "C:\Users\Developer\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Back Office\Customers\CustomerAccounts.vb", 65)
            ' Nothing here, unlike the empty object returned when nothing matches, signals that
            ' the lookup itself failed.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetCurrentCustomerAccountBalance(customerAccountId As Integer) As Task(Of Double)
        Try
            Dim sBalance As Double = 0
            Dim sSql As String = "Select Sum(CustomerAccountTransactions.SaleAmount) AS SumOfSaleAmount, "
            sSql &= "Sum(CustomerAccountTransactions.DepositAmount) AS SumOfDepositAmount From CustomerAccountTransactions Where "
            ' Only rows with Void = 0 are counted, so voided sales and deposits drop out of both
            ' sums.
            sSql &= "CustomerAccountTransactions.Void=0 And CustomerAccountTransactions.CustomerAccountId = @CustomerAccountId"

            Using dbConn As New SqlConnection(ConnectionString.ConnString(False))
                dbConn.Open()
                Dim SelectCommand As New SqlCommand(sSql, dbConn)
                SelectCommand.Parameters.AddWithValue("@CustomerAccountId", customerAccountId)
                Using myReader As SqlDataReader = Await SelectCommand.ExecuteReaderAsync()
                    Dim sSale As Double = 0.0
                    Dim sDeposit As Double = 0.0
                    ' An aggregate with no GROUP BY returns exactly one row even when no
                    ' transaction matches; its sums are then NULL, and the 0 fallbacks make the
                    ' balance 0.
                    While Await myReader.ReadAsync
                        sSale = DoubleOrDefault(myReader("SumOfSaleAmount"), 0)
                        sDeposit = DoubleOrDefault(myReader("SumOfDepositAmount"), 0)
                        ' Balance is sales minus deposits: sales of 120.50 and deposits of 100
                        ' give 20.50, and deposits larger than sales give a negative balance.
                        sBalance = (sSale - sDeposit)
                    End While

                    SelectCommand.Dispose()
                    myReader.Close()
                    dbConn.Close()
                    dbConn.Dispose()
                    Return sBalance
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetCurrentCustomerAccountBalance", "C:\Users\Developer\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Back Office\Customers\CustomerAccounts.vb", 98)
            ' A failure also returns 0, so callers cannot tell it apart from an account that has a
            ' zero balance.
            Return 0
        End Try
    End Function

End Class
