' Saves customers, customer details and customer account activity. Customer and detail saves go
' through a new Entity Framework context on each call. Account payments, account transactions and
' geocode data are written as SQL text run by SqlExecuteAsync. Each method catches any exception,
' logs it with WriteErrorLog and returns Nothing, 0 or False instead of rethrowing.
' SaveCustomerAccountPayment must run its steps in order: the ticket insert comes first so
' GetNewOrderIdByUser can find that ticket's id before the later rows reference it.
Imports Welsanex.Sql.AdoProvider

Imports System.Data.Entity
Imports LormeTia
Imports System.Data.Entity.Infrastructure
Imports PosExtensions.Utilities
Imports SettingsHelpers.ErrorLog
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.VisualBasic.Strings

Partial Public Class _customerInfo

#Region "SAVE"

    Public Shared Async Function SaveCustomer(customer As Customer) As Task(Of Customer)
        Try
            Using posContext As New AppDBContext
                ' An id of 0 means a new customer, so it is added. Any other id is attached as
                ' modified, so all of its columns are written back.
                If customer.CustomerId = 0 Then
                    posContext.Customers.Add(customer)
                Else
                    posContext.Entry(customer).State = EntityState.Modified
                End If
                ' The first save gives a new customer its generated CustomerId, which the loop
                ' then copies onto each detail.
                Await posContext.SaveChangesAsync()

                'Is there a way to let EF declare Customer Id in one save - again 
                For Each cd As CustomerDetail In customer.CustomerDetails
                    cd.CustomerId = customer.CustomerId
                    ' Each detail is marked modified, so the second save sends updates that carry
                    ' the parent's id.
                    posContext.Entry(cd).State = EntityState.Modified
                Next

                Await posContext.SaveChangesAsync()

                Return customer

            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Returning Nothing is how the caller learns that the save failed.
            Return Nothing
        End Try

    End Function

    Public Shared Async Function SaveCustomerDetail(customerDetail As CustomerDetail) As Task(Of CustomerDetail)
        Try
            Using posContext As New AppDBContext
                ' Uses the same add-or-update rule as SaveCustomer, keyed on CustomerDetailsId.
                If customerDetail.CustomerDetailsId = 0 Then
                    posContext.CustomerDetails.Add(customerDetail)
                Else
                    posContext.Entry(customerDetail).State = EntityState.Modified
                End If
                Await posContext.SaveChangesAsync()
                Return customerDetail
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function SaveCustomerAccountPayment(dto As DataServiceDTOs.SaveCustomerAccountPaymentDTO) As Task(Of Integer)
        'Paying on account doesn't create a Paymen
        'It is logged as SaleAmount in CustomerAccountTransaction 
        'The Tips are added as credits

        Try
            Dim productName As String = "ACCOUNT  #" & dto.CustomerAccountId & " PMNT"
            Dim sql As String = "Insert Into Tickets (UserId, CustomerDetailsId, Subtotal, TerminalId, SRMStatus, Void, TimeDateStamp, OrderStarted, Guests, OrderTypeId) Values ("
            ' Str always uses a period as the decimal separator and puts a leading space before
            ' non-negative numbers, so 12.5 becomes " 12.5" in the SQL.
            sql = sql & dto.UserId.ToString & ", " & dto.CustomerDetailsId & ", " & Str(dto.Amount) & ", " & dto.PosStationId & ", 0, 0, GetDate(), GetDate(), 1, " & dto.OrderTypeId & ")"

            Await SqlExecuteAsync(sql)

            ' The id of the ticket inserted above is looked up by user and station, so this call
            ' depends on that insert having finished.
            Dim RoundedOrderId As Integer = Await _customerInfo.GetNewOrderIdByUser(dto.UserId, dto.PosStationId)
            Await MiscUtilities.RoundOrderTotal(RoundedOrderId, dto.RoundFactor)

            Await MiscUtilities.LogUserAction(dto.UserId, RoundedOrderId, LormeTia.Enums.eUserAction.PaymentReceived, dto.PosStationId)

            sql = "Insert Into CustomerAccountTransactions (CustomerId, CustomerAccountId, SaleAmount, DepositAmount, UserId, TicketId) VALUES ("
            ' The payment is stored as a deposit with a sale amount of 0 and is linked to the new
            ' ticket.
            sql = sql & dto.CustomerId.ToString & ", " & dto.CustomerAccountId.ToString & ", " & "0" & ", " & Str(dto.Amount) & ", " & dto.UserId.ToString & ", " & RoundedOrderId.ToString & ")"

            Await SqlExecuteAsync(sql)

            'Adding a detail row to mark the Ticket's field OrderTypeId as "CustomerAccount
            sql = "Insert Into TicketDetails (TicketId, ItemName, Price, ItemTypeId, TaxRateId, ItemStatusId, PrepText, PrepText2, PrepPrinters) Values ("
            sql = sql & RoundedOrderId.ToString & ", '" & productName & "', " & Str(dto.Amount)
            sql = sql & ", 17, 5, 1, '" & productName & "', '" & productName & "', '0000000000')"

            Await SqlExecuteAsync(sql)


            Return RoundedOrderId

        Catch ex As Exception

            WriteErrorLog(ex)
            ' Returns 0 instead of a ticket id to signal failure.
            Return 0

        End Try

    End Function

    Public Shared Async Function SaveCustomerAccountTransaction(customerAccountTransactionInfo As CustomerAccountTransaction, posStationId As Integer) As Task(Of Boolean)

        'Handles Sales 
        'Handles Tips left on Ticket to be paid on Account 

        Try
            Dim sql As String = String.Empty

            With customerAccountTransactionInfo
                sql = "Insert Into CustomerAccountTransactions (CustomerAccountId, CustomerId, UserId, SaleAmount, DepositAmount, TicketId, Void) Values "
                sql = sql & "(" & .CustomerAccountId.ToString & ", " & .CustomerId.ToString & ", " & .CashierId.ToString
                ' The sale amount includes the gratuity, so a 40 sale with a 6 gratuity is
                ' recorded as 46, with a deposit of 0.
                sql = sql & ", " & Str(.SaleAmount + .GratuityAmount) & ", 0, " & .OrderId.ToString & ", 0)"

                Await SqlExecuteAsync(sql)
            End With

            ' The action is logged under UserId, which becomes 0 when it is null, while the
            ' inserted row uses CashierId.
            Await MiscUtilities.LogUserAction(customerAccountTransactionInfo.UserId.GetValueOrDefault, customerAccountTransactionInfo.OrderId, LormeTia.Enums.eUserAction.AcctTransaction, posStationId)

            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False

        End Try

    End Function

    Public Shared Async Function SaveGeocodeDistanceDuration(customerDetail As CustomerDetail) As Task(Of Boolean)
        Try
            Dim sql As String = "Update CustomerDetails Set Distance = '" & If(customerDetail.Distance, String.Empty).Replace("'", "''") & "', "
            ' Each value has its single quotes doubled so it can sit inside a SQL literal, and
            ' Geocode is first cut to at most 35 characters by Left.
            sql = sql & "Duration = '" & If(customerDetail.Duration, String.Empty).Replace("'", "''") & "', Geocode='" & If(Left(customerDetail.Geocode, 35), String.Empty).Replace("'", "''") & "' "
            sql = sql & "Where CustomerDetailsId = " & customerDetail.CustomerDetailsId

            Await SqlExecuteAsync(sql)

            ' True only means the statement ran without an exception. The number of rows updated
            ' is not checked.
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

End Class
