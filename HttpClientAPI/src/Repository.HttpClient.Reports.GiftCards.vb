' Fetches gift card and PLU report lists from the service's "reports/" routes by sending caller
' SQL text as an escaped query parameter. Each method waits for the GET and throws on a
' non-success status. It then reads the body through a stream, StreamReader and JsonReader chain
' into rows of its own type. Failures are logged without a method label and turned into an empty
' list.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports LormeTia
Imports SettingsHelpers
Imports HttpClientAPI.HaveExtensions

Partial Public Class Repository

#Region "Reports"
    'GiftCardSummaryActiveReport
    Public Async Function GiftCardSummaryActiveReport(sql As String) As Task(Of IEnumerable(Of GiftCardSummaryActiveReportInfo))
        Try
            ' Escaping keeps &, = and spaces in the SQL from breaking the query string. Nothing
            ' makes EscapeDataString throw, and the Catch then returns an empty list.
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("GiftCardSummaryActiveReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    ' Typed as the base JsonReader, which is all Deserialize needs; the concrete
                    ' reader is still a JsonTextReader.
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of GiftCardSummaryActiveReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The log call gets only the exception, so entries from these methods do not name
            ' which report failed.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of GiftCardSummaryActiveReportInfo)
        End Try
    End Function
    'GiftCardTransactionsReport
    Public Async Function GiftCardTransactionsReport(sql As String) As Task(Of IEnumerable(Of GiftCardTransactionsReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            ' Same flow as GiftCardSummaryActiveReport; only the route name and row type change.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("GiftCardTransactionsReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of GiftCardTransactionsReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of GiftCardTransactionsReportInfo)
        End Try
    End Function
    'GiftCardTransactionsVoidsReport
    Public Async Function GiftCardTransactionsVoidsReport(sql As String) As Task(Of IEnumerable(Of GiftCardTransactionsVoidsReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            ' Same flow again, with its own route and row type.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("GiftCardTransactionsVoidsReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of GiftCardTransactionsVoidsReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of GiftCardTransactionsVoidsReportInfo)
        End Try
    End Function
    'PLUListReport
    Public Async Function PLUListReport(sql As String) As Task(Of IEnumerable(Of PLUListReportInfo))
        Try
            Dim qs As String = "sql=" & Uri.EscapeDataString(sql)
            ' The route segment for this report also comes from GetAsyncMethodName given a string
            ' literal.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName("PLUListReport") & "?" & qs)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of PLUListReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list is also what a report with no matching rows would give, so callers
            ' cannot tell the two apart.
            Return New List(Of PLUListReportInfo)
        End Try
    End Function

#End Region

End Class
