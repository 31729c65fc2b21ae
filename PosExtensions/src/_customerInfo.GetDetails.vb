' Looks up customers and their address details through AppDBContext, opening a short-lived context
' for each query. GetCustomerByPhone normalises the phone number and finds the customer id. It
' then gets the customer's default detail record and passes that record's id to GetCustomer, which
' builds the result. Every method here logs exceptions with ErrorLog.WriteErrorLog and returns
' Nothing, so callers check for Nothing rather than catch errors.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers
Imports Twilio

Partial Public Class _customerInfo

#Region "Get"

    Public Shared Async Function GetCustomerByPhone(ByVal phone As String, ByVal vatTax As Boolean, ByVal phoneFormatSettings As PhoneFormatSettings, ByVal deliveryMapDistanceLimit As Integer, ByVal includeSalesData As Boolean, ByVal saleText As String, ByVal paymentText As String, ByVal orderText As String) As Task(Of Customer)

        Try
            ' The query below compares numbers by exact equality, so cleaning has to happen first.
            phone = CleanPhoneNumber(phone)

            Dim customerId As Integer
            Using dbCustomers As New AppDBContext
                ' With no matching phone, DefaultIfEmpty makes customerId 0 instead of throwing,
                ' and the lookup returns Nothing. If several customers share the number, an unordered first
                ' match is used.
                customerId = Await dbCustomers.Customers.Where(Function(x) x.PhoneNumber = phone).Select(Function(x) x.CustomerId).DefaultIfEmpty(0).FirstOrDefaultAsync
            End Using

            If customerId = 0 Then
                Return Nothing
            End If

            ' If this is Nothing, the next line throws, and the Catch turns that into a Nothing
            ' return.
            Dim customerDetail = Await DefaultCustomerDetail(customerId)

            Return Await GetCustomer(customerDetail.CustomerDetailsId, vatTax, phoneFormatSettings, deliveryMapDistanceLimit, includeSalesData, saleText, paymentText, orderText)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Private Shared Async Function GetCustomerDetails(ByVal customerId As Integer) As Task(Of IEnumerable(Of CustomerDetail))

        Try
            Using _dbCustomerDetail As New AppDBContext
                Dim _customerDetail As List(Of CustomerDetail) = Await _dbCustomerDetail.CustomerDetails.Where(Function(x) x.CustomerId = customerId).ToListAsync
                For Each item As CustomerDetail In _customerDetail
                    ' Len returns 0 for Nothing as well as for an empty string, so both become
                    ' "-". The context is never saved, so the change only affects the returned
                    ' objects.
                    If Len(item.Street) = 0 Then
                        item.Street = "-"
                    End If
                Next
                Return _customerDetail
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Shared Async Function GetCustomerDetail(customerDetailsId As Integer) As Task(Of CustomerDetail)

        Try
            Using _dbCustomerDetail As New AppDBContext
                ' An unknown id returns Nothing rather than throwing.
                Dim _customerDetail As CustomerDetail = Await _dbCustomerDetail.CustomerDetails.Where(Function(x) x.CustomerDetailsId = customerDetailsId).FirstOrDefaultAsync

                Return _customerDetail

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

#End Region

End Class
