' Turns caller-supplied SQL into lists of report row objects for house account and gift card
' reports. Each function opens its own connection from ConnString(False), runs the SQL text
' unchanged, and reads rows asynchronously. It maps named columns into one info object per row
' through the OrDefault helpers, then closes everything and returns the list. The functions share
' no state, so they can be called in any order. On any exception the function logs the error and
' returns Nothing rather than throwing.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class StandardReports

    ''' <summary>
    ''' The SQL must return CustomerAccountId, CustomerName, CustomerId, BalanceDue, MaximumValue
    ''' and CountOfTransactionId, because reader("name") throws when a column is absent and that
    ''' ends in the Catch. A query with no rows yields an empty list, which callers can tell apart
    ''' from the Nothing returned on failure.
    ''' </summary>
    Public Shared Async Function HouseAccountSummaryReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of HouseAccountSummaryReportInfo))
        Try
            Dim ret As New List(Of HouseAccountSummaryReportInfo)

            ' The connection opens synchronously; only command execution and row reads are
            ' awaited.
            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)

            Dim reader = Await cmd.ExecuteReaderAsync()
            ' Rows are added in the order the query returns them, one info object per row.
            Do While Await reader.ReadAsync
                Dim nr As New HouseAccountSummaryReportInfo
                ' The second argument to each helper is its fallback: 0 for numbers, "" for text.
                nr.CustomerAccountId = IntOrDefault(reader("CustomerAccountId"), 0)
                nr.CustomerName = StringOrDefault(reader("CustomerName"), "")
                nr.CustomerId = IntOrDefault(reader("CustomerId"), 0)
                nr.BalanceDue = DoubleOrDefault(reader("BalanceDue"), 0)
                nr.MaximumValue = DoubleOrDefault(reader("MaximumValue"), 0)
                nr.CountOfTransactionId = IntOrDefault(reader("CountOfTransactionId"), 0)
                ret.Add(nr)

            Loop
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return ret
        Catch ex As Exception
            ' The error is logged and swallowed, so callers must check for Nothing before
            ' enumerating the result.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the same six columns as HouseAccountSummaryReport, so the SQL needs the same column
    ''' names, but the rows are stored as HouseAccountSummaryBalanceDueReportInfo.
    ''' </summary>
    Public Shared Async Function HouseAccountSummaryBalanceDueReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of HouseAccountSummaryBalanceDueReportInfo))
        Try
            Dim ret As New List(Of HouseAccountSummaryBalanceDueReportInfo)

            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)

            Dim reader = Await cmd.ExecuteReaderAsync()
            Do While Await reader.ReadAsync
                Dim nr As New HouseAccountSummaryBalanceDueReportInfo
                nr.CustomerAccountId = IntOrDefault(reader("CustomerAccountId"), 0)
                nr.CustomerName = StringOrDefault(reader("CustomerName"), "")
                nr.CustomerId = IntOrDefault(reader("CustomerId"), 0)
                nr.BalanceDue = DoubleOrDefault(reader("BalanceDue"), 0)
                nr.MaximumValue = DoubleOrDefault(reader("MaximumValue"), 0)
                nr.CountOfTransactionId = IntOrDefault(reader("CountOfTransactionId"), 0)
                ret.Add(nr)

            Loop
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return ret
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The SQL must supply CustomerName, TimeDateStamp, SaleAmount, DepositAmount, TicketId,
    ''' CustomerAccountId and TransactionId.
    ''' </summary>
    Public Shared Async Function HouseAccountTransactionsReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of HouseAccountTransactionsReportInfo))
        Try
            Dim ret As New List(Of HouseAccountTransactionsReportInfo)

            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)

            Dim reader = Await cmd.ExecuteReaderAsync()
            Do While Await reader.ReadAsync
                Dim nr As New HouseAccountTransactionsReportInfo
                nr.CustomerName = StringOrDefault(reader("CustomerName"), "")
                ' Now is evaluated again for each row, so a row that takes this fallback carries
                ' the time it was read rather than one fixed value.
                nr.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Now)
                nr.SaleAmount = DoubleOrDefault(reader("SaleAmount"), 0)
                nr.DepositAmount = DoubleOrDefault(reader("DepositAmount"), 0)
                nr.TicketId = IntOrDefault(reader("TicketId"), 0)
                nr.CustomerAccountId = IntOrDefault(reader("CustomerAccountId"), 0)
                nr.TransactionId = IntOrDefault(reader("TransactionId"), 0)
                ret.Add(nr)

            Loop
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return ret
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The SQL must supply GiftCardID, GiftCardStripe, SoldBy, CurrentValue, Disabled, Expires and
    ''' SoldOn.
    ''' </summary>
    Public Shared Async Function GiftCardSummaryAllReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of GiftCardSummaryAllReportInfo))
        Try
            Dim ret As New List(Of GiftCardSummaryAllReportInfo)

            Dim conn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)

            Dim reader = Await cmd.ExecuteReaderAsync()
            Do While Await reader.ReadAsync
                Dim nr As New GiftCardSummaryAllReportInfo
                nr.GiftCardID = IntOrDefault(reader("GiftCardID"), 0)
                nr.GiftCardStripe = StringOrDefault(reader("GiftCardStripe"), "")
                nr.SoldBy = StringOrDefault(reader("SoldBy"), "")
                nr.CurrentValue = DoubleOrDefault(reader("CurrentValue"), 0)
                ' Disabled falls back to False, and both dates below fall back to the read time
                ' (Now).
                nr.Disabled = BoolOrDefault(reader("Disabled"), False)
                nr.Expires = DateOrDefault(reader("Expires"), Now)
                nr.SoldOn = DateOrDefault(reader("SoldOn"), Now)
                ret.Add(nr)

            Loop
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return ret
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
