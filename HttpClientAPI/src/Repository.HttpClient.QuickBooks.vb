Imports Newtonsoft.Json
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository


    ''' <summary>
    ''' Returns 0 after logging any failure, so a failed call looks the same as a real zero total.
    ''' </summary>
    Public Async Function GetItemSalesTotal(itemTypeId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
            Dim params As String = "itemTypeId=" & itemTypeId
            ' The date is turned into text by VB's conversion under the current culture and is not
            ' URL-encoded, so the server must parse that same format.
            params = params & "&dtStartBusinessDay=" & dtStartBusinessDay
            params = params & "&dtEndBusinessDay=" & dtEndBusinessDay
            ' The Boolean is sent as "True" or "False".
            params = params & "&includeArchivedOrders=" & includeArchivedOrders
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("GetItemSalesTotal") & "?" & params)
            ' A non-success status throws here and ends in the catch, which returns 0.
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
            ret = 0
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Like GetItemSalesTotal, 0 is returned after any logged failure.
    ''' </summary>
    Public Async Function GetSalesTaxTotal(lSalesTaxId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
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
            ret = 0
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' There is no item type or tax id here, only the business-day range and the archived-orders
    ''' flag. Failure also returns 0.
    ''' </summary>
    Public Async Function GetDiscountTotal(dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        Dim ret As Double

        Try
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
            ret = 0
        End Try

        Return ret

    End Function

End Class
