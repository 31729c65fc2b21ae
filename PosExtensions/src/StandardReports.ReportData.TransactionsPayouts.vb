' Runs report queries passed in as SQL text and turns each result row into a typed report record.
' All four functions follow the same path: open a connection from
' ConnectionString.ConnString(False), execute the text as-is, read rows in order, map named
' columns through the StringOrDefault, IntOrDefault, DoubleOrDefault and DateOrDefault helpers
' with a per-column fallback, then close everything and return the list. No state is shared
' between calls, because each call opens its own connection. Any exception is logged through
' ErrorLog.WriteErrorLog and returned as Nothing, so callers must tell Nothing (failure) apart
' from an empty list (no rows).
Imports LormeTia
Imports PosExtensions.Common
Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class StandardReports


    ''' <summary>
    ''' The sql text must yield columns named TransactionType, TransactionId, TicketId, TerminalId,
    ''' CashDrawerId, TimeDateStamp, LastName, FirstName and Amount; asking the reader for a column
    ''' the result set lacks throws, which lands in the Catch and makes the whole call return
    ''' Nothing.
    ''' </summary>
    Public Shared Async Function TransactionsLargeAmountReport(sql As String) As Task(Of IEnumerable(Of TransactionsLargeAmountReportInfo))

        Try

            Dim result = New List(Of TransactionsLargeAmountReportInfo)
            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            ' The command runs the caller's text unchanged with no parameters, so any filter
            ' values must already be inside sql.
            Dim cmd = New SqlCommand(sql, conn)
            Dim reader = Await cmd.ExecuteReaderAsync

            ' Rows are read one at a time while ReadAsync returns True; an empty result set skips
            ' the loop and returns an empty list.
            While Await reader.ReadAsync
                Dim data = New TransactionsLargeAmountReportInfo
                data.TransactionType = (StringOrDefault(reader("TransactionType"), ""))
                data.TransactionId = IntOrDefault(reader("TransactionId"), 0)
                data.TicketId = IntOrDefault(reader("TicketId"), 0)
                data.TerminalId = IntOrDefault(reader("TerminalId"), 0)
                data.CashDrawerId = IntOrDefault(reader("CashDrawerId"), 0)
                ' The fallback is the local time at the moment of reading, so such a row shows
                ' when the report ran, not when the transaction happened.
                data.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                data.LastName = StringOrDefault(reader("LastName"), "")
                data.FirstName = StringOrDefault(reader("FirstName"), "")
                data.Amount = DoubleOrDefault(reader("Amount"), 0)
                result.Add(data)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing signals failure, and the exception detail is kept only in the error log.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expects one row per grouping with columns OrderType, TransactionType, CountOfTicketId,
    ''' SumOfGuests and SumOfAmount; the count and guest sum are read as integers and the amount sum
    ''' as a Double.
    ''' </summary>
    Public Shared Async Function TransactionsByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of TransactionsByOrderTypeReportInfo))

        Try

            Dim result = New List(Of TransactionsByOrderTypeReportInfo)
            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd = New SqlCommand(sql, conn)
            Dim reader = Await cmd.ExecuteReaderAsync

            While Await reader.ReadAsync
                Dim data = New TransactionsByOrderTypeReportInfo
                data.OrderType = StringOrDefault(reader("OrderType"), "")
                data.TransactionType = StringOrDefault(reader("TransactionType"), "")
                data.CountOfTicketId = IntOrDefault(reader("CountOfTicketId"), 0)
                data.SumOfGuests = IntOrDefault(reader("SumOfGuests"), 0)
                data.SumOfAmount = DoubleOrDefault(reader("SumOfAmount"), 0)

                result.Add(data)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expects PaidOutId, TxDate, Cashier, PaidOutReason, PaidOutVendor, PaidOutAmount and Notes
    ''' columns; rows keep the order the sql returns them in.
    ''' </summary>
    Public Shared Async Function PayoutsByDateReport(sql As String) As Task(Of IEnumerable(Of PayoutsByDateReportInfo))

        Try

            Dim result = New List(Of PayoutsByDateReportInfo)
            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd = New SqlCommand(sql, conn)
            Dim reader = Await cmd.ExecuteReaderAsync

            While Await reader.ReadAsync
                Dim data = New PayoutsByDateReportInfo
                data.PaidOutId = IntOrDefault(reader("PaidOutId"), 0)
                data.TxDate = DateOrDefault(reader("TxDate"), Microsoft.VisualBasic.DateAndTime.Now)
                data.Cashier = StringOrDefault(reader("Cashier"), "")
                data.PaidOutReason = StringOrDefault(reader("PaidOutReason"), "")
                data.PaidOutVendor = StringOrDefault(reader("PaidOutVendor"), "")
                data.PaidOutAmount = DoubleOrDefault(reader("PaidOutAmount"), 0)
                data.Notes = StringOrDefault(reader("Notes"), "")
                result.Add(data)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expects UserId, LastName, FirstName, MiddleName, ActionDescription, TimeDateStamp, TicketId
    ''' and PosStationId columns.
    ''' </summary>
    Public Shared Async Function EmployeeActionsLogReport(sql As String) As Task(Of IEnumerable(Of EmployeeActionsLogReportInfo))

        Try

            Dim result = New List(Of EmployeeActionsLogReportInfo)
            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd = New SqlCommand(sql, conn)
            Dim reader = Await cmd.ExecuteReaderAsync

            While Await reader.ReadAsync
                Dim data = New EmployeeActionsLogReportInfo
                data.UserId = IntOrDefault(reader("UserId"), 0)
                data.LastName = StringOrDefault(reader("LastName"), "")
                data.FirstName = StringOrDefault(reader("FirstName"), "")
                data.MiddleName = StringOrDefault(reader("MiddleName"), "")
                data.ActionDescription = StringOrDefault(reader("ActionDescription"), "")
                data.TimeDateStamp = DateOrDefault(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                data.TicketId = IntOrDefault(reader("TicketId"), 0)
                ' Unlike the other integer columns in this file, the station falls back to 1
                ' rather than 0, so a row without a station reads as station 1.
                data.PosStationId = IntOrDefault(reader("PosStationId"), 1)
                result.Add(data)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
