' Requests order and transaction summary lists from the web API under the summarylists route. Both
' methods pack the same seven arguments into a SummaryListDTO, post it as UTF-8 JSON, and
' deserialize the reply into a typed result through the shared serializer. The last route segment
' comes from GetAsyncMethodName. Any exception is logged through ErrorLog and turned into Nothing.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "Orders Summary List"

    Public Async Function OrdersSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, VatTax As Boolean, RoundFactor As Double, Filters As String, RowCount As Integer, orderId As Integer) As Task(Of OrdersSummaryData)
        Try
            ' Arguments are copied field by field into the DTO, so the server sees them under the
            ' DTO's property names rather than the parameter names; for example, orderId is sent
            ' as OrderId.
            Dim summaryList As New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay, .SummaryDates = SummaryDates, .VatTax = VatTax, .RoundFactor = RoundFactor, .Filters = Filters, .RowCount = RowCount, .OrderId = orderId}
            Dim jsonObject As String = JsonConvert.SerializeObject(summaryList)
            Dim stringContent As StringContent = New StringContent(jsonObject, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName(), stringContent)
            ' EnsureSuccessStatusCode throws on any non-2xx status, and the Catch below turns that
            ' into Nothing, so callers must check for Nothing before reading the summary.
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of OrdersSummaryData)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Transactions Summary List"

    Public Async Function TransactionsSummaryList(IsCurrentBusinessDay As Boolean, SummaryDates As SummaryDates, VatTax As Boolean, RoundFactor As Double, Filters As String, RowCount As Integer, orderId As Integer) As Task(Of TransactionsSummaryData)
        Try
            ' Builds the same request body as OrdersSummaryList; only the route segment and the
            ' result type differ.
            Dim summaryList As New SummaryListDTO With {.IsCurrentBusinessDay = IsCurrentBusinessDay, .SummaryDates = SummaryDates, .VatTax = VatTax, .RoundFactor = RoundFactor, .Filters = Filters, .RowCount = RowCount, .OrderId = orderId}
            Dim jsonObject As String = JsonConvert.SerializeObject(summaryList)
            Dim stringContent As StringContent = New StringContent(jsonObject, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName(), stringContent)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of TransactionsSummaryData)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing here covers both transport failures and a non-success status, just as in
            ' OrdersSummaryList.
            Return Nothing
        End Try
    End Function

#End Region

#Region "Transaction Codes Summary List"

#End Region

End Class
