' Reads and writes customer records: one method counts account transactions with raw SQL, and the
' rest each open their own short-lived AppDBContext. Every method catches any exception, logs it
' through ErrorLog and returns Nothing, which callers receive as 0, False or a null list depending
' on the return type. No state is kept between calls, so the methods need no call order.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers

Partial Public Class _customerInfo

    ''' <summary>
    ''' Counts transactions across all of the customer's accounts by joining them to
    ''' CustomerAccounts, so a customer with two accounts holding 3 and 4 transactions gets 7.
    ''' </summary>
    Public Shared Async Function CustomerAccountTransactionsCount(CustomerId As Integer) As Task(Of Integer)
        Try
            Dim str As String
            Dim reader As SqlDataReader
            Dim cmd As SqlCommand

            str = ""
            Dim result = 0

            str = "Select Count(CustomerAccountTransactions.TransactionId) AS TransactionCount From CustomerAccountTransactions Inner Join "
            str &= "CustomerAccounts On CustomerAccountTransactions.CustomerAccountId = CustomerAccounts.CustomerAccountId "
            str &= "Where (CustomerAccounts.CustomerId = @CustomerId)"


            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))

            conn.Open()

            cmd = New SqlCommand(str, conn)
            cmd.Parameters.AddWithValue("@CustomerId", CustomerId)
            reader = Await cmd.ExecuteReaderAsync()
            ' COUNT always yields exactly one row, so the loop runs once; a customer with no
            ' accounts still reads 0.
            While Await reader.ReadAsync()
                result = Convert.ToInt32(reader("TransactionCount"))
            End While

            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()

            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for an Integer result, so a failed query looks the same as a
            ' customer with no transactions.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function BlockUnblockCustomer(unblock As Boolean, customerId As Integer, reason As String) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim customer = db.Customers.Where(Function(x) x.CustomerId = customerId).FirstOrDefault()
                ' Both flags come from unblock: passing False with reason "late payment" sets
                ' IsBlocked True and stores that reason, while passing True clears the reason.
                customer.IsBlocked = Not unblock
                customer.ReasonBlocked = If(unblock, String.Empty, reason)
                ' If no customer matches, the line above throws on Nothing, the exception is
                ' logged and the caller receives False.
                Await db.SaveChangesAsync()
            End Using

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function BlockedCustomerUpdateReason(customerId As Integer, reason As String) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim customer = db.Customers.Where(Function(x) x.CustomerId = customerId).FirstOrDefault()
                ' Only the reason changes here; IsBlocked keeps its current value.
                customer.ReasonBlocked = reason

                Await db.SaveChangesAsync()
            End Using

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    Public Shared Async Function SaveCustomerAndReturnId(Customer As Customer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' An Id of 0 marks a new record to insert; any other Id attaches the object and
                ' marks every property as modified.
                If Customer.CustomerId = 0 Then
                    db.Customers.Add(Customer)
                Else
                    db.Entry(Customer).State = EntityState.Modified
                End If

                Await db.SaveChangesAsync()
            End Using

            ' For an insert, Entity Framework writes the store-generated key back into Customer
            ' during SaveChangesAsync, so the new Id is returned.
            Return Customer.CustomerId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function CustomersList() As Task(Of IEnumerable(Of Customer))
        Try
            Dim customers As List(Of Customer)

            Using db As New AppDBContext
                ' ToListAsync loads the rows before the context is disposed, so the list stays
                ' usable afterwards.
                customers = Await db.Customers.OrderBy(Function(x) x.LastName).ToListAsync()
            End Using

            Return customers
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function CustomerTypesList() As Task(Of IEnumerable(Of CustomerType))
        Try
            Dim customerTypes As List(Of CustomerType)

            Using db As New AppDBContext
                customerTypes = Await db.CustomerTypes.ToListAsync()
            End Using

            Return customerTypes
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
