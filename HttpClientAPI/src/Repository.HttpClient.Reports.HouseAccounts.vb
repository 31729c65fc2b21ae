' Fetches house account and gift card summary report lists from the service's "reports/" routes,
' sending caller SQL text as an escaped query parameter. Each method throws on a non-success
' status, reads the JSON body through one multi-resource Using into rows of its own type, and
' returns from inside it on success. On failure the Catch only logs. Control then falls through to
' the Return after the Try, which yields an empty list.
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports System.Net.Http
Imports System.IO
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports LormeTia
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Repository

#Region "Reports"
    Public Async Function HouseAccountSummaryReport(sql As String) As Task(Of IEnumerable(Of HouseAccountSummaryReportInfo))
        Try
            Dim query As String = "sql=" & Uri.EscapeDataString(sql)
            ' GetAsyncMethodName is called with no argument here, unlike the other report files
            ' that pass the method name.
            Dim data = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
            data.EnsureSuccessStatusCode()
            ' The three resources in one Using are disposed in reverse order, JSON reader first
            ' and stream last, even on a Return from inside.
            Using stream As Stream = Await data.Content.ReadAsStreamAsync(),
                  reader As New StreamReader(stream),
                  jreader As New JsonTextReader(reader)
                Return serializer.Deserialize(Of IEnumerable(Of HouseAccountSummaryReportInfo))(jreader)
            End Using
        Catch ex As Exception
            ' Logging goes through the extension-method form on the exception. No value is
            ' returned here, so execution reaches the empty-list Return below.
            ex.WriteErrorLog
        End Try
        Return New List(Of HouseAccountSummaryReportInfo)()
    End Function

    Public Async Function HouseAccountSummaryBalanceDueReport(sql As String) As Task(Of IEnumerable(Of HouseAccountSummaryBalanceDueReportInfo))
        Try
            Dim query As String = "sql=" & Uri.EscapeDataString(sql)
            Dim data = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
            data.EnsureSuccessStatusCode()
            Using stream As Stream = Await data.Content.ReadAsStreamAsync(),
                  reader As New StreamReader(stream),
                  jreader As New JsonTextReader(reader)
                Return serializer.Deserialize(Of IEnumerable(Of HouseAccountSummaryBalanceDueReportInfo))(jreader)
            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        Return New List(Of HouseAccountSummaryBalanceDueReportInfo)()
    End Function

    Public Async Function HouseAccountTransactionsReport(sql As String) As Task(Of IEnumerable(Of HouseAccountTransactionsReportInfo))
        Try
            Dim query As String = "sql=" & Uri.EscapeDataString(sql)
            Dim data = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
            data.EnsureSuccessStatusCode()
            Using stream As Stream = Await data.Content.ReadAsStreamAsync(),
                  reader As New StreamReader(stream),
                  jreader As New JsonTextReader(reader)
                Return serializer.Deserialize(Of IEnumerable(Of HouseAccountTransactionsReportInfo))(jreader)
            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        Return New List(Of HouseAccountTransactionsReportInfo)()
    End Function

    ''' <summary>
    ''' Same flow as the house account methods, though the rows are gift card summaries.
    ''' </summary>
    Public Async Function GiftCardSummaryAllReport(sql As String) As Task(Of IEnumerable(Of GiftCardSummaryAllReportInfo))
        Try
            Dim query As String = "sql=" & Uri.EscapeDataString(sql)
            Dim data = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & query)
            data.EnsureSuccessStatusCode()
            Using stream As Stream = Await data.Content.ReadAsStreamAsync(),
                  reader As New StreamReader(stream),
                  jreader As New JsonTextReader(reader)
                Return serializer.Deserialize(Of IEnumerable(Of GiftCardSummaryAllReportInfo))(jreader)
            End Using
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
        ' Reached only after a failure, since every successful path returns inside the Using.
        Return New List(Of GiftCardSummaryAllReportInfo)()
    End Function
#End Region ' Reports
End Class
