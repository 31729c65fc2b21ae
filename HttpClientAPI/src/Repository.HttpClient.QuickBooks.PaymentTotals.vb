' Fetches single numeric totals from endpoints under "quickbooks/", with one GET request per
' method. Each method builds a query string and appends it to BaseAddress, "quickbooks/" and
' whatever GetAsyncMethodName returns. It then requires a success status and reads the body as a
' Double with the shared serializer. Any exception is logged through SettingsHelpers.ErrorLog and
' returned as 0, so a caller cannot tell a failed call from a real zero total. HttpClient,
' BaseAddress and serializer come from the rest of the partial class, and these methods keep no
' state of their own.
Imports System.IO
Imports System.Threading.Tasks
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function GetPaidOutTotal(dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Try
            ' Date and Boolean values are turned into text by Visual Basic's default conversion
            ' for the current culture and are not URL-encoded. Booleans become "True" or "False",
            ' so the server must accept those exact forms.
            Dim requestString As String = "dtStartBusinessDay=" & dtStartBusinessDay
            requestString = requestString & "&dtEndBusinessDay=" & dtEndBusinessDay
            requestString = requestString & "&includeArchivedOrders=" & includeArchivedOrders
            ' The only thing in the URL that differs between these methods is the path segment
            ' from GetAsyncMethodName; the request shape is otherwise the same.
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName() & "?" & requestString)
            ' A non-2xx status throws here and lands in the Catch block, which gives 0 rather than
            ' an error.
            response.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the JSON reader, the StreamReader and the stream
            ' even though the Return happens inside them.
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(streamReader)
                        ' The body must be a bare JSON number such as 125.5; a body that cannot be
                        ' read as a Double throws and becomes 0.
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A total of 0 comes back for every failure, whether network, status or parsing.
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Sends only the item type id and no date range or archive flag, so the server alone decides
    ''' which orders are counted.
    ''' </summary>
    Public Async Function GetMenuCategorySalesTotal(lItemTypeId As Integer) As Task(Of Double)
        Try
            Dim requestString As String = "lItemTypeId=" & lItemTypeId
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName() & "?" & requestString)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Builds exactly the same query as GetMenuCategorySalesTotal; only the endpoint segment taken
    ''' from GetAsyncMethodName differs.
    ''' </summary>
    Public Async Function GetBarCategorySalesTotal(lItemTypeId As Integer) As Task(Of Double)
        Try
            Dim requestString As String = "lItemTypeId=" & lItemTypeId
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName() & "?" & requestString)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Filters by payment type over the business-day range, and includeArchivedOrders is passed
    ''' through to the server.
    ''' </summary>
    Public Async Function GetPaymentTotals(lPaymentTypeId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Try
            Dim requestString As String = "lPaymentTypeId=" & lPaymentTypeId
            ' The &= operator builds the same string as the longer concatenation form used in
            ' GetPaidOutTotal.
            requestString &= "&dtStartBusinessDay=" & dtStartBusinessDay
            requestString &= "&dtEndBusinessDay=" & dtEndBusinessDay
            requestString &= "&includeArchivedOrders=" & includeArchivedOrders
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName() & "?" & requestString)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Same shape as GetPaymentTotals, but filtered by credit card type id instead of payment type
    ''' id.
    ''' </summary>
    Public Async Function GetCreditCardPaymentTotals(ccTypeId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Try
            Dim requestString As String = "ccTypeId=" & ccTypeId
            requestString &= "&dtStartBusinessDay=" & dtStartBusinessDay
            requestString &= "&dtEndBusinessDay=" & dtEndBusinessDay
            requestString &= "&includeArchivedOrders=" & includeArchivedOrders
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName() & "?" & requestString)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using streamReader As New StreamReader(responseStream)
                    Using reader As New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
