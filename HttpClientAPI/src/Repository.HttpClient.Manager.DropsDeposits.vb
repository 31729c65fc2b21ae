' Sends cash-drop and deposit requests to the manager endpoints, and an unsent time-sheet count
' request to the sevenshifts endpoint, through the shared HttpClient with URLs built on
' BaseAddress. Each method builds a query string or serializes its argument to a JSON body, awaits
' the request and throws on a non-success status. It then streams the reply through the shared
' serializer into a Boolean or Integer. The Boolean methods log any failure through ErrorLog and
' return Nothing, while the count method lets exceptions reach its caller.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Deletion goes out as a GET with the id in the query string, so id 42 gives
    ''' manager/DeleteCashDrop?cashDropId=42.
    ''' </summary>
    Public Async Function DeleteCashDrop(cashDropId As Integer) As Task(Of Boolean)
        Try
            Dim queryStringParams = "cashDropId=" & cashDropId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}manager/DeleteCashDrop?{queryStringParams}")
            ' A non-success status throws here, so the catch below treats HTTP errors the same as
            ' network or parse failures.
            response.EnsureSuccessStatusCode()
            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(responseStream)
                    ' Reading through a JsonTextReader deserializes straight from the stream
                    ' rather than first loading the whole body into a string.
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to False for a Boolean, so the caller cannot tell a failed request
            ' from a server reply of false.
            Return Nothing
        End Try
    End Function

    Public Async Function SevenShiftsUnsentTimeSheetEntriesCount(startDate As DateTime, endDate As DateTime) As Task(Of Integer)
        ' The "s" format gives yyyy-MM-ddTHH:mm:ss with no offset, independent of culture, and
        ' escaping turns each colon into %3A.
        Dim queryStringParams = "startDate=" & Uri.EscapeDataString(startDate.ToString("s", Globalization.CultureInfo.InvariantCulture))
        queryStringParams &= "&endDate=" & Uri.EscapeDataString(endDate.ToString("s", Globalization.CultureInfo.InvariantCulture))
        ' The route segment after sevenshifts/ comes from GetAsyncMethodName().
        Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}sevenshifts/{GetAsyncMethodName()}?{queryStringParams}")
        ' With no Try here, an HTTP, network or JSON error propagates to the caller instead of
        ' being logged and turned into a default.
        response.EnsureSuccessStatusCode()
        Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
            Using reader As New IO.StreamReader(responseStream)
                Using jsonReader As New JsonTextReader(reader)
                    Return serializer.Deserialize(Of Integer)(jsonReader)
                End Using
            End Using
        End Using
    End Function

    Public Async Function AddCashDrop(cashDrop As CashDropInfo) As Task(Of Boolean)
        Try
            ' JsonConvert serializes the request body, while the reply is read with the shared
            ' serializer instance.
            Dim json As String = JsonConvert.SerializeObject(cashDrop)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}manager/AddCashDrop", stringContent)
            response.EnsureSuccessStatusCode()
            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(responseStream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Async Function AddDeposit(deposit As EmployeeBankDepositInfo) As Task(Of Boolean)
        Try
            Dim json As String = JsonConvert.SerializeObject(deposit)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}manager/AddDeposit", stringContent)
            response.EnsureSuccessStatusCode()
            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(responseStream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Voiding posts the whole deposit object as the JSON body, not just an id.
    ''' </summary>
    Public Async Function VoidDeposit(deposit As EmployeeBankDepositInfo) As Task(Of Boolean)
        Try
            Dim json As String = JsonConvert.SerializeObject(deposit)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}manager/VoidDeposit", stringContent)
            response.EnsureSuccessStatusCode()
            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(responseStream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
