' Fetches customer account data from the "customeraccounts" endpoints under baseAddress. Each
' method builds a query string, issues a GET on the shared HttpClient and streams the JSON body
' through the shared serializer. Any exception, including a non-success status raised by
' EnsureSuccessStatusCode, is logged under the method's name and replaced by a fallback value. The
' fallback differs by method: an empty invoice object, zero, Nothing or an empty list.
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function GetCustomerAccountInvoice(customerAccountId As Integer) As Task(Of CustomerAccountInvoiceInfo)
        Try
            ' The integer is concatenated as plain digits, so 42 gives "customerAccountId=42" and
            ' needs no escaping.
            Dim query = "customerAccountId=" & customerAccountId
            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "customeraccounts/GetCustomerAccountInvoice?" & query)
            ' A non-2xx status throws here and lands in the Catch, so the caller gets the fallback
            ' rather than the response body.
            response.EnsureSuccessStatusCode()
            ' The stream, reader and JSON reader are disposed innermost first even though Return
            ' leaves from inside them.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of CustomerAccountInvoiceInfo)(jsonReader)
                    End Using
                End Using
            End Using
        Catch x As Exception
            ErrorLog.WriteErrorLog(x, NameOf(GetCustomerAccountInvoice))
            Return New CustomerAccountInvoiceInfo
        End Try
    End Function
    Public Async Function GetCurrentCustomerAccountBalance(customerAccountId As Integer) As Task(Of Double)
        Try
            Dim query = "customerAccountId=" & customerAccountId
            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "customeraccounts/GetCurrentCustomerAccountBalance?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(jsonReader)
                    End Using
                End Using
            End Using
        Catch x As Exception
            ErrorLog.WriteErrorLog(x, NameOf(GetCurrentCustomerAccountBalance))
            ' A failure yields 0, which callers cannot tell apart from a real zero balance.
            Return 0
        End Try
    End Function

    Public Async Function CustomerAccountsListByName(query As String) As Task(Of IEnumerable(Of CustomerAccount))
        Try
            ' If() turns a Nothing query into an empty string because Uri.EscapeDataString rejects
            ' null. Escaping stops characters such as spaces or "&" from splitting the query, so
            ' "a b&c" is sent as "a%20b%26c".
            Dim searchQuery = "query=" & Uri.EscapeDataString(If(query, ""))
            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "customeraccounts/CustomerAccountsListByName?" & searchQuery)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of CustomerAccount))(jsonReader)
                    End Using
                End Using
            End Using
        Catch x As Exception
            ErrorLog.WriteErrorLog(x, NameOf(CustomerAccountsListByName))
            ' Unlike GetCustomerAccountsList, this failure path returns Nothing, so callers must
            ' check the result before enumerating it.
            Return Nothing
        End Try
    End Function
    Public Async Function GetCustomerAccountsList(saleText As String, paymentText As String, orderText As String, availableText As String, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of CustomerAccount))
        Try
            Dim query = "saleText=" & Uri.EscapeDataString(If(saleText, ""))
            query += "&paymenttext=" & Uri.EscapeDataString(If(paymentText, ""))
            query += "&orderText=" & Uri.EscapeDataString(If(orderText, ""))
            query += "&availableText=" & Uri.EscapeDataString(If(availableText, ""))
            ' Concatenating the Boolean writes "True" or "False" into the query.
            query += "&isbackoffice=" & isBackOffice
            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "customeraccounts/getcustomeraccountslist?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of CustomerAccount))(jsonReader)
                    End Using
                End Using
            End Using
        Catch x As Exception
            ErrorLog.WriteErrorLog(x, NameOf(GetCustomerAccountsList))
            ' Failure returns an empty list, so the caller cannot tell an error apart from no
            ' matching accounts.
            Return New List(Of CustomerAccount)
        End Try
    End Function

End Class
