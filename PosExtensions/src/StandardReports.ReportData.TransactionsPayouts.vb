Imports LormeTia
Imports PosExtensions.Common
Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class StandardReports


    ''' <summary>
    ''' Runs the supplied query and maps each row to a report item. No rows gives an empty list, but
    ''' any exception gives Nothing after logging, so callers must check for Nothing separately from
    ''' empty.
    ''' </summary>
    Public Shared Async Function TransactionsLargeAmountReport(sql As String) As Task(Of IEnumerable(Of TransactionsLargeAmountReportInfo))

        Try

            Dim result = New List(Of TransactionsLargeAmountReportInfo)
            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd = New SqlCommand(sql, conn)
            Dim reader = Await cmd.ExecuteReaderAsync

            While Await reader.ReadAsync
                Dim data = New TransactionsLargeAmountReportInfo
                ' The query must return every column read here by name. A missing column throws,
                ' and the whole report comes back as Nothing rather than partial rows.
                data.TransactionType = (IsStringNullOrEmpty(reader("TransactionType"), ""))
                data.TransactionId = IsIntNullOrEmpty(reader("TransactionId"), 0)
                data.TicketId = IsIntNullOrEmpty(reader("TicketId"), 0)
                data.TerminalId = IsIntNullOrEmpty(reader("TerminalId"), 0)
                data.CashDrawerId = IsIntNullOrEmpty(reader("CashDrawerId"), 0)
                ' A null stamp falls back to the time of the run, so such rows sort and group
                ' under the current moment rather than a fixed date.
                data.TimeDateStamp = IsDateNullOrEmpty(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                data.LastName = IsStringNullOrEmpty(reader("LastName"), "")
                data.FirstName = IsStringNullOrEmpty(reader("FirstName"), "")
                data.Amount = IsDoubleNullOrEmpty(reader("Amount"), 0)
                result.Add(data)
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Rows already read before the failure are discarded.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same contract as the large-amount loader: empty list for no rows, Nothing on any error.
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
                data.OrderType = IsStringNullOrEmpty(reader("OrderType"), "")
                data.TransactionType = IsStringNullOrEmpty(reader("TransactionType"), "")
                ' SQL SUM and COUNT columns can come back null, for example SUM over only null
                ' values, and then read as 0 here.
                data.CountOfTicketId = IsIntNullOrEmpty(reader("CountOfTicketId"), 0)
                data.SumOfGuests = IsIntNullOrEmpty(reader("SumOfGuests"), 0)
                data.SumOfAmount = IsDoubleNullOrEmpty(reader("SumOfAmount"), 0)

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
    ''' Same contract as the other loaders. A null TxDate becomes the run time.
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
                data.PaidOutId = IsIntNullOrEmpty(reader("PaidOutId"), 0)
                data.TxDate = IsDateNullOrEmpty(reader("TxDate"), Microsoft.VisualBasic.DateAndTime.Now)
                data.Cashier = IsStringNullOrEmpty(reader("Cashier"), "")
                data.PaidOutReason = IsStringNullOrEmpty(reader("PaidOutReason"), "")
                data.PaidOutVendor = IsStringNullOrEmpty(reader("PaidOutVendor"), "")
                data.PaidOutAmount = IsDoubleNullOrEmpty(reader("PaidOutAmount"), 0)
                data.Notes = IsStringNullOrEmpty(reader("Notes"), "")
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
    ''' Same contract as the other loaders. A null TimeDateStamp becomes the run time.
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
                data.UserId = IsIntNullOrEmpty(reader("UserId"), 0)
                data.LastName = IsStringNullOrEmpty(reader("LastName"), "")
                data.FirstName = IsStringNullOrEmpty(reader("FirstName"), "")
                data.MiddleName = IsStringNullOrEmpty(reader("MiddleName"), "")
                data.ActionDescription = IsStringNullOrEmpty(reader("ActionDescription"), "")
                data.TimeDateStamp = IsDateNullOrEmpty(reader("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                data.TicketId = IsIntNullOrEmpty(reader("TicketId"), 0)
                ' Unlike the other ids, a missing station defaults to 1, not 0, so such actions
                ' are reported against station 1.
                data.PosStationId = IsIntNullOrEmpty(reader("PosStationId"), 1)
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
