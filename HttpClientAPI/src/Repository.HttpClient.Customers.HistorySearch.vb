' Customer lookups against the web service at BaseAddress, using the Repository's shared
' HttpClient and Json.NET serializer. Each call sends one request: four use a GET query string and
' one POSTs a JSON body. Each then checks the status and streams the JSON reply into the result
' type. Any failure is logged and turned into a fixed fallback (empty list, False, 0 or "error"),
' so callers never see an exception and must test for these fallbacks themselves.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region " Customers "

    ''' <summary>
    ''' Returns the customer's order history; records and itemLength are passed to the service
    ''' unchanged and not checked here.
    ''' </summary>
    Public Async Function OrderHistory(ByVal customerId As Integer,
                                        ByVal records As Integer,
                                        ByVal itemLength As Integer) As Task(Of IEnumerable(Of OrderWithDetails))
        Dim result As IEnumerable(Of OrderWithDetails)
        Try
            ' Integers need no escaping, so customerId 42, records 10, itemLength 30 give
            ' "customers/orderhistory?customerId=42&records=10&itemLength=30".
            Dim url As String = "customerId=" & customerId
            url &= "&records=" & records
            url &= "&itemLength=" & itemLength
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/orderhistory?" & url)
            ' A non-success status throws here, so it reaches the Catch and produces the
            ' empty-list fallback.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        ' Deserializing straight from the stream avoids holding the whole reply in
                        ' one string; a JSON null body leaves result as Nothing rather than an
                        ' empty list.
                        result = serializer.Deserialize(Of IEnumerable(Of OrderWithDetails))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            result = New List(Of OrderWithDetails)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends the whole CustomerDetail as a UTF-8 JSON body and returns the Boolean the service
    ''' sends back.
    ''' </summary>
    Public Async Function SaveGeocodeDistanceDuration(ByVal customer As CustomerDetail) As Task(Of Boolean)
        Dim value As Boolean
        Try
            Dim result As String = JsonConvert.SerializeObject(customer)
            Dim Content As New StringContent(result, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customers/SaveGeocodeDistanceDuration", Content)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        value = serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A transport or parse failure also yields False, the same value the service can
            ' return.
            Return False
        End Try
        Return value
    End Function

    Public Async Function CustomerIdFromPhoneNumber(ByVal phoneNumber As String) As Task(Of Integer)
        Dim value As Integer
        Try
            ' Nothing becomes an empty string, and characters such as '+' and spaces are
            ' percent-encoded, so "+1 555" is sent as "%2B1%20555".
            Dim url As String = "phoneNumber=" & Uri.EscapeDataString(If(phoneNumber, ""))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/CustomerIdFromPhoneNumber?" & url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        value = serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' 0 is the fallback on any failure.
            Return 0
        End Try
        Return value
    End Function

    Public Async Function FormatCustomerNameFromCustomerId(ByVal customerId As Integer,
                                        ByVal lastNameFirst As Boolean) As Task(Of String)
        Dim value As String
        Try
            Dim url As String = "customerId=" & customerId
            ' A Boolean joined to a String gives "True" or "False", so the query reads
            ' "lastNameFirst=True".
            url &= "&lastNameFirst=" & lastNameFirst
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/FormatCustomerNameFromCustomerId?" & url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        value = serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' "error" is a literal fallback, so a caller that shows the result directly will
            ' display that word.
            Return "error"
        End Try
        Return value
    End Function

    Public Async Function GetCustomersListSearchResults(ByVal searchQuery As String,
                                                        ByVal isPhoneNumber As Boolean) As Task(Of IEnumerable(Of CustomerSearchResult))
        Dim value As IEnumerable(Of CustomerSearchResult)
        Try
            ' The search text is escaped the same way as the phone number.
            Dim url As String = "searchQuery=" & Uri.EscapeDataString(If(searchQuery, ""))
            url &= "&isPhoneNumber=" & isPhoneNumber
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/GetCustomersListSearchResults?" & url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        value = serializer.Deserialize(Of IEnumerable(Of CustomerSearchResult))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list is returned on failure, so callers can enumerate the result without a
            ' Nothing check.
            value = New List(Of CustomerSearchResult)
        End Try
        Return value
    End Function

#End Region

End Class
