' Wraps a set of customer endpoints of an HTTP service for the Repository class. Each method
' builds a query string, sends a GET through the shared HttpClient to BaseAddress plus a
' "customers/" route, and streams the JSON body into the shared serializer. Any failure, including
' a non-success status, is written to ErrorLog and swallowed, so callers get a fallback value
' instead of an exception.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository


    ''' <summary>
    ''' Returns The customer
    ''' </summary>
    Public Async Function GetCustomer(customerDetailsId As Int32, includeSalesData As Boolean, vatTax As Boolean, saleText As String, paymentText As String, ordertext As String, deliveryMapDistanceLimit As Integer) As Task(Of Customer)
        Try
            Dim Query As String = ""
            ' Numbers and Booleans are concatenated as text, so customerDetailsId 5 with vatTax
            ' True gives "customerDetailsId=5&vattax=True".
            Query = "customerDetailsId=" & customerDetailsId
            Query &= "&vattax=" & vatTax
            Query &= "&deliveryMapDistanceLimit=" & deliveryMapDistanceLimit
            Query &= "&includeSalesData=" & includeSalesData
            ' Free-text values are URL-encoded so that spaces, "&" or "=" in them cannot split the
            ' query; "a b" is sent as "a+b".
            Query &= "&saleText=" & Net.WebUtility.UrlEncode(saleText)
            Query &= "&paymentText=" & Net.WebUtility.UrlEncode(paymentText)
            Query &= "&orderText=" & Net.WebUtility.UrlEncode(ordertext)

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/getcustomer?" & Query)
                ' Throws on any non-2xx status, which sends control to the Catch block instead of
                ' parsing an error body.
                response.EnsureSuccessStatusCode()


                ' The JSON reader reads the response stream directly without buffering it into a
                ' string first, and the Using blocks release the stream and response after
                ' Deserialize returns.
                Using s As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Customer)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns an empty Customer, not Nothing, so callers cannot tell an
            ' error from a customer with no data.
            Return New Customer
        End Try
    End Function

    ''' <summary>
    ''' Calls the same route as GetCustomer but sends customerId instead of customerDetailsId and
    ''' orders its parameters differently.
    ''' </summary>
    Public Async Function GetCustomerX(customerId As Integer, vatTax As Boolean, deliveryMapDistanceLimit As Int32, includeSalesData As Boolean, saleText As String, paymentText As String, orderText As String) As Task(Of Customer)
        Try
            Dim query As String
            query = "customerId=" & customerId
            query &= "&vatTax=" & vatTax
            query &= "&deliveryMapDistanceLimit=" & deliveryMapDistanceLimit
            query &= "&includeSalesData=" & includeSalesData
            query &= "&saleText=" & Net.WebUtility.UrlEncode(saleText)
            query &= "&paymentText=" & Net.WebUtility.UrlEncode(paymentText)
            query &= "&orderText=" & Net.WebUtility.UrlEncode(orderText)
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/GetCustomer?" & query)
                response.EnsureSuccessStatusCode()
                Using s As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Customer)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike GetCustomer, a failure here returns Nothing, so callers must check for it
            ' before using the result.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Blocks a customer
    ''' </summary>
    Public Async Function BlockCustomer(customerId As Integer, reason As String) As Task(Of Boolean)
        Try
            Dim query As String
            query = "customerId=" & customerId
            ' The reason is URL-encoded and sent in the query string of a GET, not in a request
            ' body.
            query &= "&reason=" & Net.WebUtility.UrlEncode(reason)
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/BlockCustomer?" & query)
                response.EnsureSuccessStatusCode()
                Using s As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            ' The service's JSON body is read as a single Boolean that reports the
                            ' outcome of the block.
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a refused block and any logged exception.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unblocks the customer
    ''' </summary>
    Public Async Function UnblockCustomer(customerId As Integer) As Task(Of Boolean)
        Try
            Dim query As String
            ' Only the id is sent; the server's Boolean reply is returned, with False on any
            ' logged exception.
            query = "customerId=" & customerId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/UnblockCustomer?" & query)
                response.EnsureSuccessStatusCode()
                Using s As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
