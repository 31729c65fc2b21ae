' Runs caller-supplied SQL text against the configured database and maps each returned row into a
' report object, for three transaction reports: a per-type summary, a per-transaction detail
' listing and a voids listing. All three functions follow the same path. Each opens a new
' connection from the settings connection string and executes the query. It reads rows
' asynchronously and converts each named column through the StringOrDefault, IntOrDefault,
' DoubleOrDefault or DateOrDefault helpers. It then disposes the command and closes the reader and
' connection. No state is shared between calls, and any exception is logged and turned into a
' Nothing result.
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports LormeTia
Imports SettingsHelpers
Partial Public Class StandardReports

    ''' <summary>
    ''' The query must return columns named TransactionType, CountOfTxAmount, SumOfTxAmount,
    ''' AvgOfTxAmount, MinOfTxAmount and MaxOfTxAmount. A missing name makes the reader's indexer
    ''' throw, which lands in the Catch and yields Nothing. A query with no rows yields an empty
    ''' list instead.
    ''' </summary>
    Public Shared Async Function TransactionsSummaryReport(ByVal sql As String) As Task(Of IEnumerable(Of TransactionsSummaryReportInfo))
        Dim data As SqlDataReader
        Try
            Dim results As New List(Of TransactionsSummaryReportInfo)
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            data = Await cmd.ExecuteReaderAsync
            While Await data.ReadAsync
                Dim rq As New TransactionsSummaryReportInfo
                ' Database nulls become the given fallback (empty string, 0 or 0.0), so a null
                ' aggregate reads the same as a real zero.
                rq.TransactionType = StringOrDefault(data("TransactionType"), "")
                rq.CountOfTxAmount = IntOrDefault(data("CountOfTxAmount"), 0)
                rq.SumOfTxAmount = DoubleOrDefault(data("SumOfTxAmount"), 0.0)
                rq.AvgOfTxAmount = DoubleOrDefault(data("AvgOfTxAmount"), 0.0)
                rq.MinOfTxAmount = DoubleOrDefault(data("MinOfTxAmount"), 0.0)
                rq.MaxOfTxAmount = DoubleOrDefault(data("MaxOfTxAmount"), 0.0)
                results.Add(rq)
            End While
            cmd.Dispose()
            data.Close()
            cn.Close()
            cn.Dispose()
            Return results
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must test for Nothing before enumerating, since failure is reported this way
            ' rather than by an exception.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Expects one row per transaction with the nine columns read below; the same missing-column
    ''' and empty-result behaviour as the summary applies.
    ''' </summary>
    Public Shared Async Function TransactionsDetailReport(ByVal sql As String) As Task(Of IEnumerable(Of TransactionsDetailReportInfo))
        Dim data As SqlDataReader
        Try
            Dim results As New List(Of TransactionsDetailReportInfo)
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            data = Await cmd.ExecuteReaderAsync
            While Await data.ReadAsync
                Dim rq As New TransactionsDetailReportInfo
                rq.TransactionType = StringOrDefault(data("TransactionType"), "")
                rq.TransactionId = IntOrDefault(data("TransactionId"), 0)
                rq.TicketId = IntOrDefault(data("TicketId"), 0)
                rq.TerminalId = IntOrDefault(data("TerminalId"), 0)
                rq.CashDrawerId = IntOrDefault(data("CashDrawerId"), 0)
                ' A null timestamp falls back to the moment this row is read, so such rows show
                ' the report's run time rather than a stored time.
                rq.TimeDateStamp = DateOrDefault(data("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                rq.LastName = StringOrDefault(data("LastName"), "")
                rq.FirstName = StringOrDefault(data("FirstName"), "")
                ' Amount goes through the Double helper and is then converted with CDec, whereas
                ' the voids report assigns the Double directly.
                rq.Amount = CDec(DoubleOrDefault(data("Amount"), 0.0))
                results.Add(rq)
            End While
            cmd.Dispose()
            data.Close()
            cn.Close()
            cn.Dispose()
            Return results
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the same columns as the detail report plus ExtendedInfo, so the query must also return
    ''' that column.
    ''' </summary>
    Public Shared Async Function TransactionsVoidsReport(ByVal sql As String) As Task(Of IEnumerable(Of TransactionsVoidsReportInfo))
        Dim data As SqlDataReader
        Try
            Dim results As New List(Of TransactionsVoidsReportInfo)
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            data = Await cmd.ExecuteReaderAsync
            While Await data.ReadAsync
                Dim rq As New TransactionsVoidsReportInfo
                rq.TransactionType = StringOrDefault(data("TransactionType"), "")
                rq.TransactionId = IntOrDefault(data("TransactionId"), 0)
                rq.TicketId = IntOrDefault(data("TicketId"), 0)
                rq.TerminalId = IntOrDefault(data("TerminalId"), 0)
                rq.CashDrawerId = IntOrDefault(data("CashDrawerId"), 0)
                rq.TimeDateStamp = DateOrDefault(data("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                rq.LastName = StringOrDefault(data("LastName"), "")
                rq.FirstName = StringOrDefault(data("FirstName"), "")
                rq.Amount = DoubleOrDefault(data("Amount"), 0.0)
                rq.ExtendedInfo = StringOrDefault(data("ExtendedInfo"), "")
                results.Add(rq)
            End While
            cmd.Dispose()
            data.Close()
            cn.Close()
            cn.Dispose()
            Return results
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
