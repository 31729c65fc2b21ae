' Asks the service's quickbooks endpoints for three totals over a business-day range: sales for an
' item type, tax for a sales tax id, and discounts. Each method builds its query string by
' concatenation and gets the endpoint name from GetAsyncMethodName. It then streams the JSON body
' into a Double with the shared serializer. All three log any exception through ErrorLog and
' rethrow it, so callers must handle failures. The methods share no state and need no call order.
Imports Newtonsoft.Json
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository


    ''' <summary>
    ''' Logs any failure and then rethrows it to the caller.
    ''' </summary>
    Public Async Function GetItemSalesTotal(itemTypeId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
            ' Dates and Booleans become text through Visual Basic's default string conversion, so
            ' the server must parse that format, for example True for the flag.
            Dim params As String = "itemTypeId=" & itemTypeId
            params = params & "&dtStartBusinessDay=" & dtStartBusinessDay
            params = params & "&dtEndBusinessDay=" & dtEndBusinessDay
            params = params & "&includeArchivedOrders=" & includeArchivedOrders
            ' The URL takes the form BaseAddress & "quickbooks/" & name &
            ' "?itemTypeId=3&dtStartBusinessDay=...".
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("GetItemSalesTotal") & "?" & params)
            ' A non-success status throws here and ends in the catch, which logs and rethrows.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        ' The body is read as one JSON value converted to Double, and a
                        ' deserialization error takes the same log-and-rethrow path.
                        ret = serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try

        ' This line is reached only on success, because the catch always rethrows.
        Return ret

    End Function

    ''' <summary>
    ''' Like GetItemSalesTotal, any failure is logged and rethrown.
    ''' </summary>
    Public Async Function GetSalesTaxTotal(lSalesTaxId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
            ' The query has the same shape as GetItemSalesTotal's, with lSalesTaxId in place of
            ' itemTypeId.
            Dim params As String = "lSalesTaxId=" & lSalesTaxId
            params = params & "&dtStartBusinessDay=" & dtStartBusinessDay
            params = params & "&dtEndBusinessDay=" & dtEndBusinessDay
            params = params & "&includeArchivedOrders=" & includeArchivedOrders
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("GetSalesTaxTotal") & "?" & params)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        ret = serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' There is no item type or tax id here, only the business-day range and the archived-orders
    ''' flag. Failure is also logged and rethrown.
    ''' </summary>
    Public Async Function GetDiscountTotal(dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
            ' The query starts with dtStartBusinessDay, so it has no leading ampersand.
            Dim params As String = "dtStartBusinessDay=" & dtStartBusinessDay
            params = params & "&dtEndBusinessDay=" & dtEndBusinessDay
            params = params & "&includeArchivedOrders=" & includeArchivedOrders
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("GetDiscountTotal") & "?" & params)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        ret = serializer.Deserialize(Of Double)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A bare Throw keeps the original exception and its stack trace.
            Throw
        End Try

        Return ret

    End Function

End Class
