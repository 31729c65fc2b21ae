' Fetches report rows from the server's reports endpoints by GET, passing a SQL string as the sql
' query parameter. The JSON array in the reply is deserialized into typed rows. The endpoint name
' after "reports/" comes from GetAsyncMethodName. Errors are logged and an empty list is returned,
' so callers always receive an enumerable.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository

    Public Async Function AccountInvoiceReport(sql As String) As Task(Of IEnumerable(Of AccountInvoiceReportInfo))
        Try
            ' If() turns Nothing into an empty string, because EscapeDataString throws on null.
            ' Escaping stops spaces, & and = from breaking the query, so "a b&c" is sent as
            ' "a%20b%26c".
            Dim query As String = "sql=" & Uri.EscapeDataString(If(sql, ""))

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
                response.EnsureSuccessStatusCode()

                Using s As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of AccountInvoiceReportInfo))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure lets callers enumerate the result without checking for
            ' Nothing.
            Return New List(Of AccountInvoiceReportInfo)
        End Try
    End Function

    Public Async Function TransactionsSummaryReport(sql As String) As Task(Of IEnumerable(Of TransactionsSummaryReportInfo))
        Try
            Dim query As String = "sql=" & Uri.EscapeDataString(If(sql, ""))

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
                response.EnsureSuccessStatusCode()

                Using s As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(s)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of TransactionsSummaryReportInfo))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of TransactionsSummaryReportInfo)
        End Try
    End Function
End Class
