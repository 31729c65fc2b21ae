' Fetches report rows and one card-void flag from the web service with GET requests, then streams
' each reply through the shared serializer into typed results. Each URL joins the shared
' baseAddress, a path segment and a query string. Every method runs the same sequence: build the
' query, await GetAsync, reject a non-success status, deserialize the body, and return it. An
' exception raised anywhere inside the Try is logged through ErrorLog and turned into an empty
' list or False. Callers therefore cannot tell a failed request from an empty or negative result.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers
Partial Public Class Repository
    ''' <summary>
    ''' The caller's sql text is sent as the single sql query value. The endpoint segment comes from
    ''' GetAsyncMethodName given the literal method name, so renaming this function leaves the URL
    ''' unchanged unless the literal is edited too.
    ''' </summary>
    Public Async Function InventoryUsageByWeekdayReport(sql As String) As Task(Of IEnumerable(Of InventoryUsageByWeekdayReportInfo))
        Dim url As String
        Dim response As HttpResponseMessage
        Dim items As IEnumerable(Of InventoryUsageByWeekdayReportInfo)
        Try
            ' EscapeDataString percent-encodes reserved characters so the whole statement stays
            ' one query value; for example a=1&b=2 becomes a%3D1%26b%3D2. A null sql throws here
            ' and ends in the Catch below.
            url = "sql=" & System.Uri.EscapeDataString(sql)
            ' ConfigureAwait(False) lets the code after this await resume without the captured
            ' synchronization context. The later ReadAsStreamAsync await has no such setting.
            response = Await httpClient.GetAsync(baseAddress & "reports/" & GetAsyncMethodName("InventoryUsageByWeekdayReport") & "?" & url).ConfigureAwait(False)
            ' Any non-2xx status throws HttpRequestException, which skips deserialization and
            ' leads to the empty list in the Catch.
            response.EnsureSuccessStatusCode()
            ' The three resources are disposed in reverse order when the block ends. Deserialize
            ' has already read the whole array into a collection by then.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync,
                 streamReader As StreamReader = New StreamReader(stream),
                 jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                ' A body of JSON null yields Nothing here, and Nothing is returned as is rather
                ' than replaced by an empty list.
                items = serializer.Deserialize(Of IEnumerable(Of InventoryUsageByWeekdayReportInfo))(jsonTextReader)
            End Using
            Return items
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A new empty list lets callers enumerate the result after a failure without checking
            ' for Nothing.
            Return New List(Of InventoryUsageByWeekdayReportInfo)
        End Try
    End Function
    ''' <summary>
    ''' This is the same request pattern as the weekday report, aimed at the supplier segment with
    ''' the supplier row type.
    ''' </summary>
    Public Async Function InventoryReceivedBySupplierReport(sql As String) As Task(Of IEnumerable(Of InventoryReceivedBySupplierReportInfo))
        Dim url As String
        Dim response As HttpResponseMessage
        Dim items As IEnumerable(Of InventoryReceivedBySupplierReportInfo)
        Try
            url = "sql=" & System.Uri.EscapeDataString(sql)
            response = Await httpClient.GetAsync(baseAddress & "reports/" & GetAsyncMethodName("InventoryReceivedBySupplierReport") & "?" & url).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync,
                 streamReader As StreamReader = New StreamReader(stream),
                 jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                items = serializer.Deserialize(Of IEnumerable(Of InventoryReceivedBySupplierReportInfo))(jsonTextReader)
            End Using
            Return items
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryReceivedBySupplierReportInfo)
        End Try
    End Function
    Public Async Function InventoryReceivedByCategoryReport(sql As String) As Task(Of IEnumerable(Of InventoryReceivedByCategoryReportInfo))
        Dim url As String
        Dim response As HttpResponseMessage
        Dim items As IEnumerable(Of InventoryReceivedByCategoryReportInfo)
        Try
            url = "sql=" & System.Uri.EscapeDataString(sql)
            response = Await httpClient.GetAsync(baseAddress & "reports/" & GetAsyncMethodName("InventoryReceivedByCategoryReport") & "?" & url).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync,
                 streamReader As StreamReader = New StreamReader(stream),
                 jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                items = serializer.Deserialize(Of IEnumerable(Of InventoryReceivedByCategoryReportInfo))(jsonTextReader)
            End Using
            Return items
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of InventoryReceivedByCategoryReportInfo)
        End Try
    End Function
    ''' <summary>
    ''' Asks the creditcards endpoint to void post-auth transactions for an order and a card
    ''' number's digits, and reads a JSON boolean reply. The path is fixed rather than taken from
    ''' GetAsyncMethodName.
    ''' </summary>
    Public Async Function VoidExistingDataCapPostAuthTransactions(orderId As Integer, card4 As Integer) As Task(Of Boolean)
        Dim url As String
        Dim response As HttpResponseMessage
        Dim data As Boolean
        Try
            ' Integers need no escaping; orderId 1042 and card4 4321 give orderId=1042&card4=4321.
            url = "orderId=" & orderId
            url &= "&card4=" & card4
            response = Await httpClient.GetAsync(baseAddress & "creditcards/VoidExistingDataCapPostAuthTransactions?" & url).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync,
                 streamReader As StreamReader = New StreamReader(stream),
                 jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                ' The body must be a bare JSON boolean such as true; other content throws, and
                ' that is reported as False.
                data = serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
            Return data
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A False here looks the same as a server reply of false, so a failed request cannot
            ' be told from a refused void.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Payouts follow the same reports pattern as the inventory methods above, passing the literal
    ''' name to GetAsyncMethodName.
    ''' </summary>
    Public Async Function PayoutsByDateReport(sql As String) As Task(Of IEnumerable(Of PayoutsByDateReportInfo))
        Dim url As String
        Dim response As HttpResponseMessage
        Dim items As IEnumerable(Of PayoutsByDateReportInfo)
        Try
            url = "sql=" & System.Uri.EscapeDataString(sql)
            response = Await httpClient.GetAsync(baseAddress & "reports/" & GetAsyncMethodName("PayoutsByDateReport") & "?" & url).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync,
                 streamReader As StreamReader = New StreamReader(stream),
                 jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                items = serializer.Deserialize(Of IEnumerable(Of PayoutsByDateReportInfo))(jsonTextReader)
            End Using
            Return items
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of PayoutsByDateReportInfo)
        End Try
    End Function
End Class
