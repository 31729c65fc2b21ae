' Maps between customer ids, customer-details ids and phone numbers, and deletes a customer with
' its details. Each lookup opens its own context or connection and needs no prior call. On any
' exception the error is logged and a fallback is returned: an empty string, 0 or False. A caller
' therefore cannot tell "not found" apart from "failed".
Imports System.Data.Entity
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers.ErrorLog

Partial Public Class _customerInfo


    Public Shared Async Function PhoneNumberFromCustomerId(customerId As Integer) As Task(Of String)
        Try
            Using db As New AppDBContext
                ' DefaultIfEmpty("") makes an unknown id return an empty string instead of
                ' Nothing.
                Return Await (From x In db.Customers Where x.CustomerId = customerId Select x.PhoneNumber).DefaultIfEmpty("").FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Async Function CustomerIdFromCustomerDetailsId(customerDetailsId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                Return Await (From x In db.CustomerDetails Where x.CustomerDetailsId = customerDetailsId Select x.CustomerId).DefaultIfEmpty(0).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function


    Public Shared Async Function CustomerDetailsIdFromCustomerId(customerId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' A customer can own several details rows. With no ordering, which details id
                ' comes back first is not fixed.
                Return Await (From x In db.CustomerDetails Where x.CustomerId = customerId Select x.CustomerDetailsId).DefaultIfEmpty(0).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function DeleteCustomer(customerId As Integer) As Task(Of Boolean)
        Try
            ' Every details id of the customer is gathered by loading the full customer, starting
            ' from its default detail.
            Dim defaultCustomer = Await DefaultCustomerDetail(customerId)
            Dim customer = Await GetCustomer(defaultCustomer.CustomerDetailsId, True, Nothing, 0, False, "", "", "")
            For Each customerDetail In customer.CustomerDetails
                ' Tickets are unlinked by resetting their CustomerDetailsId to 0 before the
                ' details rows go. The order is tickets, then details, then the customer row.
                Await mAdo.SqlExecuteAsync("Update Tickets Set CustomerDetailsId = 0 Where CustomerDetailsId = " & customerDetail.CustomerDetailsId)
            Next
            Await mAdo.SqlExecuteAsync("Delete From CustomerDetails Where CustomerId=" & customerId)
            Await mAdo.SqlExecuteAsync("Delete From Customers Where CustomerId=" & customerId)
            ' Each statement runs on its own. A failure partway leaves the earlier statements
            ' applied, and the method still returns False.
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function CustomerIdFromPhoneNumber(phoneNumber As String) As Task(Of Integer)
        Try
            Dim customerId As Integer = 0
            Dim qry As String = "Select CustomerId From Customers Where PhoneNumber = @phoneNumber"
            Dim dr As SqlClient.SqlDataReader
            Dim cmd As SqlClient.SqlCommand
            Dim conn As SqlClient.SqlConnection
            conn = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using conn
                conn.Open()
                cmd = New SqlClient.SqlCommand(qry, conn)
                Using cmd
                    ' The input is cleaned before comparing, so it only matches numbers stored in
                    ' that cleaned form.
                    cmd.Parameters.AddWithValue("@phoneNumber", CleanPhoneNumber(phoneNumber))
                    dr = Await cmd.ExecuteReaderAsync
                    Using dr
                        ' If several rows match, each read overwrites customerId, so the last row
                        ' wins. No match leaves 0.
                        Do While Await dr.ReadAsync
                            customerId = IntOrDefault(dr.Item("CustomerId"), 0)
                        Loop
                        cmd.Dispose()
                        dr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return customerId
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
