' Wraps a remote service's customer endpoints for city lists, phone lookups and saves, using the
' class's HttpClient, BaseAddress and serializer. Each method builds a URL under "customers/",
' sends a GET or POST, and streams the JSON reply through a JsonTextReader into the result type. A
' non-success status throws inside the Try, so every failure is logged through
' ErrorLog.WriteErrorLog and turned into a fallback value instead of reaching the caller.
Imports System.Text
Imports System.Net.Http
Imports SettingsHelpers
Imports LormeTia
Imports Newtonsoft.Json
Imports System.IO
Imports System.Collections.Generic


Partial Public Class Repository

    Public Async Function GetCities() As Task(Of IEnumerable(Of String))
        Try
            ' No slash is added between BaseAddress and "customers/", so BaseAddress needs its own
            ' trailing slash for a valid path.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/GetCities")
            ' A non-2xx status throws HttpRequestException here, which the Catch below turns into
            ' the fallback result.
            response.EnsureSuccessStatusCode()
            ' Reading from the stream avoids buffering the whole body as a string; the three
            ' readers are disposed in reverse order when the block ends.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As New StreamReader(stream),
                  jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of IEnumerable(Of String))(jsonReader)
            End Using
        Catch e As Exception
            Call ErrorLog.WriteErrorLog(e)
            ' An empty list lets callers enumerate without a null check, but it looks the same as
            ' a server that truly has no cities.
            Return New List(Of String)
        End Try
    End Function

    Public Async Function GetCustomerByPhone(phone As String, vatTax As Boolean, deliveryMapDistanceLimit As Integer, includeSalesData As Boolean, saleText As String, paymentText As String, orderText As String) As Task(Of Customer)
        Try
            ' Text values are URL-encoded, e.g. phone "+30 210" becomes "%2B30+210". Booleans and
            ' integers go in unencoded as their string form, such as "True" or "5".
            Dim parameters As String = "phone=" & System.Net.WebUtility.UrlEncode(phone)
            parameters = parameters & "&vatTax=" & vatTax
            parameters = parameters & "&deliveryMapDistanceLimit=" & deliveryMapDistanceLimit
            parameters = parameters & "&includeSalesData=" & includeSalesData
            parameters = parameters & "&saleText=" & System.Net.WebUtility.UrlEncode(saleText)
            parameters = parameters & "&paymentText=" & System.Net.WebUtility.UrlEncode(paymentText)
            parameters = parameters & "&orderText=" & System.Net.WebUtility.UrlEncode(orderText)

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/GetCustomerByPhone?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As New StreamReader(stream),
                  jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Customer)(jsonReader)
            End Using

        Catch e As Exception
            Call ErrorLog.WriteErrorLog(e)
            ' Nothing marks failure, yet a JSON null reply also deserializes to Nothing, so
            ' callers cannot tell the two apart.
            Return Nothing
        End Try
    End Function

    'Saving
    Public Async Function SaveCustomer(customer As Customer) As Task(Of Customer)
        Try
            ' The request body uses JsonConvert's default settings, while the reply is read with
            ' serializer, so both must agree on Customer's JSON shape.
            Dim json As String = JsonConvert.SerializeObject(customer)
            Dim data = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customers/SaveCustomer", data)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                          streamReader As New StreamReader(stream),
                          jsonReader As JsonTextReader = New JsonTextReader(streamReader)

                ' The result is a new object built from the reply, not the instance passed in.
                Return serializer.Deserialize(Of Customer)(jsonReader)
            End Using
        Catch e As Exception
            Call ErrorLog.WriteErrorLog(e)
            Return Nothing
        End Try
    End Function

    Public Async Function SaveCustomerDetail(customerDetail As CustomerDetail) As Task(Of CustomerDetail)
        Try
            Dim json As String = JsonConvert.SerializeObject(customerDetail)
            Dim data = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customers/SaveCustomerDetail", data)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                          streamReader As New StreamReader(stream),
                          jsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of CustomerDetail)(jsonReader)
            End Using
        Catch e As Exception
            Call ErrorLog.WriteErrorLog(e)
            Return Nothing
        End Try
    End Function

    Public Async Function GetCustomerNamePhone(customerDetailsId As Integer) As Task(Of String)
        Try
            ' An Integer needs no URL encoding, so it is concatenated directly.
            Dim parameters As String = "customerDetailsId=" & customerDetailsId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/GetCustomerNamePhone?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As New StreamReader(stream),
                  jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of String)(jsonReader)
            End Using

        Catch e As Exception
            Call ErrorLog.WriteErrorLog(e)
            ' The sentinel "error" cannot be told apart from a genuine reply whose text is
            ' "error".
            Return "error"
        End Try
    End Function

End Class
