' Adds two shared async customer-account lookups to _customerInfo. One fetches a single account by
' ID through the Entity Framework context. The other runs a parameterized SQL search that returns
' at most 20 accounts joined to their customers' names. Each of those search rows is then filled
' in with a default details ID, the current balance and the remaining credit, using further
' awaited calls. Both methods log any exception and return Nothing instead of throwing.
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class _customerInfo

    Public Shared Async Function CustomerAccount(customerAccountId As Integer) As Task(Of CustomerAccount)
        'Return a single CustomerAccount by ID
        Try

            Using ctx As New AppDBContext
                ' FirstOrDefaultAsync yields Nothing when no account has this ID, so callers get
                ' Nothing both for a missing ID and for a logged error.
                Return Await ctx.CustomerAccounts.FirstOrDefaultAsync(Function(x) x.CustomerAccountId = customerAccountId)
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Find &amp; Return &amp; IEnumerable List of CustomerAccounts matching the parameter
    ''' </summary>
    ''' <param name="query"></param>
    ''' <returns></returns>
    Public Shared Async Function CustomerAccountsListByName(query As String) As Task(Of IEnumerable(Of CustomerAccount))

        Try

            Dim _customerAccountsList As New List(Of CustomerAccount)

            Dim sqlStr = "Select Top 20 CustomerAccounts.CustomerAccountId, CustomerAccounts.CustomerId,"
            sqlStr &= "CustomerAccounts.MaximumValue, Customers.LastName, Customers.FirstName "
            sqlStr &= "From CustomerAccounts Inner Join Customers ON CustomerAccounts.CustomerID = Customers.CustomerId "
            ' Each condition wraps the parameter in wildcards, so a row matches if the text
            ' appears anywhere in the first name, last name, card barcode or card number.
            sqlStr &= "Where Customers.LastName Like '%' + @query + '%' "
            sqlStr &= "or Customers.FirstName Like '%' + @query + '%' "
            sqlStr &= "or CustomerAccounts.CardBarcode Like '%' + @query + '%' "
            sqlStr &= "or CustomerAccounts.CardNumber Like '%' + @query + '%' "
            sqlStr &= "Order By  Customers.LastName"

            sqlStr = If(sqlStr, "")

            Using conn As New SqlConnection(ConnectionString.ConnString)
                conn.Open()

                Using comm As New SqlCommand(sqlStr, conn)
                    ' A Nothing query is sent as an empty string, which makes every pattern '%%',
                    ' so it returns the first 20 accounts by last name.
                    comm.Parameters.AddWithValue("@query", If(query, String.Empty))

                    Using dReader As SqlDataReader = Await comm.ExecuteReaderAsync

                        Do While Await dReader.ReadAsync

                            Dim custAcct As New CustomerAccount

                            Dim fName = Common.DbHelpers.StringOrDefault(dReader.Item("FirstName"), String.Empty)
                            Dim lName = Common.DbHelpers.StringOrDefault(dReader.Item("LastName"), String.Empty)

                            custAcct.CustomerAccountId = Common.DbHelpers.IntOrDefault(dReader.Item("CustomerAccountId"), Nothing)
                            custAcct.CustomerId = Common.DbHelpers.IntOrDefault(dReader.Item("CustomerId"), Nothing)

                            ' This awaits one more lookup per row; if it returned Nothing, reading
                            ' CustomerDetailsId would throw, and the whole search would return
                            ' Nothing.
                            custAcct.DefaultCustomerDetailsId = (Await DefaultCustomerDetail(custAcct.CustomerId)).CustomerDetailsId


                            custAcct.CustomerNameText = fName & " " & lName
                            ' For example, "Ann Lee [ID 7]".
                            custAcct.CustomerNameText = fName & " " & lName & " [ID " & custAcct.CustomerAccountId & "]"

                            custAcct.MaximumValue = Common.DbHelpers.DoubleOrDefault(dReader.Item("MaximumValue"), 0)
                            custAcct.BalanceDue = Await GetCustomerAccountBalance(custAcct.CustomerAccountId)
                            ' Clamps at zero, so a maximum of 500 with a balance of 620 gives 0,
                            ' while a balance of 200 gives 300.
                            custAcct.RemainingAmount = If(custAcct.MaximumValue - custAcct.BalanceDue > 0, custAcct.MaximumValue - custAcct.BalanceDue, 0)

                            _customerAccountsList.Add(custAcct)

                        Loop : dReader.Close()

                    End Using

                End Using

            End Using

            ' No matches gives an empty list, unlike the Nothing returned on error.
            Return _customerAccountsList

        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function


End Class
