' Fetches five report result sets from the service's reports route. Each function escapes the
' caller's sql text into a single query parameter, sends a GET, and streams the JSON reply through
' the shared serializer into a typed sequence. The functions use HttpClient, BaseAddress and
' serializer from the rest of the partial Repository class and keep no state of their own, so they
' can be called in any order. Any failure, including a non-success status, is logged and becomes
' an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' The result is whatever the serializer builds, so a JSON null body comes back as Nothing
    ''' rather than an empty list.
    ''' </summary>
    Public Async Function TransactionsDetailReport(sql As String) As Task(Of IEnumerable(Of TransactionsDetailReportInfo))
        Try
            ' Escaping keeps the whole text in one parameter: for example a=1&b becomes a%3D1%26b,
            ' so its & and = cannot start new parameters. A null sql makes Uri.EscapeDataString
            ' throw, which ends in the catch as an empty list.
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            ' The route's last segment is whatever GetAsyncMethodName returns for the name passed
            ' here, so that literal must stay in step with the function.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("TransactionsDetailReport") & "?" & qs)
            ' A non-2xx status throws here, so an error body never reaches the deserializer.
            response.EnsureSuccessStatusCode()
            ' The reply is streamed into the JSON reader instead of being buffered into a string
            ' first.
            Using stream1 As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream1)
                    Using jreader As New JsonTextReader(reader)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of TransactionsDetailReportInfo))(jreader)
                        ' Returning from inside the Using blocks disposes the JSON reader, then
                        ' the text reader, then the stream.
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The exception is logged with the method name and location arguments, and callers see
            ' only the empty list below.
            ErrorLog.WriteErrorLog(ex, "TransactionsDetailReport", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 65)
            ' An empty result can mean either a report with no rows or a failed call.
            Return New List(Of TransactionsDetailReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Same request, status check and fallback as TransactionsDetailReport, deserialized as void
    ''' rows.
    ''' </summary>
    Public Async Function TransactionsVoidsReport(sql As String) As Task(Of IEnumerable(Of TransactionsVoidsReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("TransactionsVoidsReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream1 As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream1)
                    Using jreader As New JsonTextReader(reader)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of TransactionsVoidsReportInfo))(jreader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TransactionsVoidsReport", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 85)
            Return New List(Of TransactionsVoidsReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Same steps again, read as large-amount rows; only the route segment and element type differ.
    ''' </summary>
    Public Async Function TransactionsLargeAmountReport(sql As String) As Task(Of IEnumerable(Of TransactionsLargeAmountReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("TransactionsLargeAmountReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream1 As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream1)
                    Using jreader As New JsonTextReader(reader)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of TransactionsLargeAmountReportInfo))(jreader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TransactionsLargeAmountReport", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 105)
            Return New List(Of TransactionsLargeAmountReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Same steps, read as rows grouped by order type.
    ''' </summary>
    Public Async Function TransactionsByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of TransactionsByOrderTypeReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("TransactionsByOrderTypeReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream1 As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream1)
                    Using jreader As New JsonTextReader(reader)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of TransactionsByOrderTypeReportInfo))(jreader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TransactionsByOrderTypeReport", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 125)
            Return New List(Of TransactionsByOrderTypeReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Same steps, read as employee action log rows, and sent under the reports route like the
    ''' transaction reports.
    ''' </summary>
    Public Async Function EmployeeActionsLogReport(sql As String) As Task(Of IEnumerable(Of EmployeeActionsLogReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("EmployeeActionsLogReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream1 As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream1)
                    Using jreader As New JsonTextReader(reader)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of EmployeeActionsLogReportInfo))(jreader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EmployeeActionsLogReport", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Reports.vb", 145)
            ' The empty list lets callers enumerate without a Nothing check, except when the body
            ' itself was JSON null.
            Return New List(Of EmployeeActionsLogReportInfo)
        End Try
    End Function

End Class
