' Computes four running cash figures for one cash drawer on one POS station: cash sales, deposit
' offsets, driver deposits and payouts. Each private shared function opens its own connection from
' ConnString(False) and runs one parameterized query. The query filters on the drawer ID and on
' the station ID, which is stored in the TerminalId column. It counts only rows whose Archived and
' DrawerReset flags are 0, so records already folded into an earlier drawer reset drop out. The
' functions share no state and can be awaited in any order. On any exception each one logs through
' ErrorLog and returns 0.0, so a failed query looks the same to the caller as a drawer with no
' activity.
Imports System.Data.SqlClient
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Manager.[Shared]
Imports SettingsHelpers

Namespace Manager.DrawerReset
Partial Public Class ManagerCashDrawers

#Region "property members"

#End Region

#Region "constructors"

#End Region

#Region "methods"

#End Region

#Region "functions"

    ''' <summary>
    ''' Returns the total of cash transactions for a cash drawer
    ''' </summary>
    ''' <param name="cashDrawerId">The cash drawer ID</param>
    ''' <param name="posStationId">The station ID</param>
    ''' <returns>Double</returns>
    Private Shared Async Function CashTransactionsTotal(cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)
        Try
            Dim cashTransactions As Double = 0.0
            Dim sql As String = "SELECT Count(Transactions.TransactionId) AS CountOfTxID, Transactions.TransactionTypeId, TransactionTypes.TransactionType, Sum(Transactions.Amount) AS SumOfTxAmount "
            sql &= "FROM TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
            ' Only rows with TransactionTypeId 1 that are not voided count here. With no matching
            ' transactions the reader returns no rows, so the loop never runs and the total stays
            ' 0.0.
            sql &= "Where (((Transactions.Archived) = 0) And ((DrawerReset) = 0) And ((Transactions.TransactionTypeId) = 1) And ((Transactions.Void) = 0) And ((Transactions.CashDrawerId) = @CashDrawerId) "
            sql &= "And ((Transactions.TerminalId) = @TerminalId)) "
            sql &= "GROUP BY Transactions.TransactionTypeId, TransactionTypes.TransactionType;"
            ' Each call opens a fresh connection, so none of the four totals shares a connection
            ' with another.
            Using objConnection As New SqlConnection(ConnString(False))
                objConnection.Open()

                'command
                Dim command As New SqlCommand(sql, objConnection)
                command.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                command.Parameters.AddWithValue("@TerminalId", posStationId)

                'read the data
                Dim rdr As SqlDataReader = Await command.ExecuteReaderAsync()
                Do While Await rdr.ReadAsync
                    ' The loop adds up every group's sum rather than taking only the first row, so
                    ' the total stays complete if the join yields more than one group.
                    cashTransactions += rdr("SumOfTxAmount")
                Loop

                ' The command and reader are released here, before the Using block ends. If an
                ' exception skips these lines, the Using block still disposes the connection.
                command.Dispose()
                rdr.Close()
                objConnection.Close()
                objConnection.Dispose()
            End Using

            Return cashTransactions

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns the total of cash deposits offset for a cash drawer
    ''' </summary>
    ''' <param name="cashDrawerId">The cash drawer ID</param>
    ''' <param name="posStationId">The station ID</param>
    ''' <returns>Double</returns>
    Private Shared Async Function DepositsOffset(cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)
        Try
            Dim depositsOffsetTotal As Double = 0.0
            Dim sql As String = "SELECT Sum(DepositsOffset) As SumOfDepositsOffset FROM EndShiftLog Where (((Archived) = 0) And ((DrawerReset) = 0) And "
            sql &= "((CashDrawerId) = @CashDrawerId) And ((TerminalId) = @TerminalId)) "
            Using objConnection As New SqlConnection(ConnString(False))
                objConnection.Open()

                'command
                Dim command As New SqlCommand(sql, objConnection)
                command.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                command.Parameters.AddWithValue("@TerminalId", posStationId)

                'read the data
                Dim rdr As SqlDataReader = Await command.ExecuteReaderAsync()
                Do While Await rdr.ReadAsync
                    ' An aggregate with no GROUP BY always returns exactly one row. Its sum is NULL
                    ' when no log rows match, so the value passes through DoubleOrDefault with a
                    ' 0.0 fallback.
                    depositsOffsetTotal = DoubleOrDefault(rdr("SumOfDepositsOffset"), 0.0)
                Loop

                command.Dispose()
                rdr.Close()
                objConnection.Close()
                objConnection.Dispose()
            End Using

            Return depositsOffsetTotal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns the total of driver deposits for a cash drawer
    ''' </summary>
    ''' <param name="cashDrawerId">The cash drawer ID</param>
    ''' <param name="posStationId">The station ID</param>
    ''' <returns>Double</returns>
    Private Shared Async Function DriverDepositsTotal(cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)
        Try
            Dim driverDeposits As Double = 0.0
            ' EndShift = 0 also excludes driver deposits already flagged at a shift end. No other
            ' query in this file applies that filter.
            Dim sql As String = "SELECT Amount, UserId FROM DriverDeposits Where ((Archived = 0) And (EndShift = 0) And ((DrawerReset) = 0) And "
            sql &= "((CashDrawerId) = @CashDrawerId) And ((TerminalId) = @TerminalId)) "
            Using objConnection As New SqlConnection(ConnString(False))
                objConnection.Open()

                'command
                Dim command As New SqlCommand(sql, objConnection)
                command.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                command.Parameters.AddWithValue("@TerminalId", posStationId)

                'read the data
                Dim rdr As SqlDataReader = Await command.ExecuteReaderAsync()
                Do While Await rdr.ReadAsync
                    ' Amounts are summed row by row on the client: deposits of 40.00 and 25.50
                    ' give 65.50. A NULL Amount would make this addition throw, which sends
                    ' control to the Catch and yields 0.0.
                    driverDeposits += rdr("Amount")
                Loop

                command.Dispose()
                rdr.Close()
                objConnection.Close()
                objConnection.Dispose()
            End Using

            ' The total is a Double, so currency sums may carry binary rounding, for example 0.1
            ' plus 0.2 is not exactly 0.3.
            Return driverDeposits

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns the total of cash drawer payouts for a cash drawer
    ''' </summary>
    ''' <param name="cashDrawerId">The cash drawer ID</param>
    ''' <param name="posStationId">The station ID</param>
    ''' <returns>Double</returns>
    Private Shared Async Function DrawerPayoutsTotal(cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)
        Try
            Dim payoutsTotal As Double = 0.0
            Dim sql As String = "SELECT PaidOutTransactions.PaidOutId, PaidOutVendors.PaidOutVendor, PaidOutReasons.PaidOutReason, PaidOutTransactions.Notes, "
            ' The inner joins keep only payouts whose reason ID and vendor ID both match existing
            ' rows. A payout missing either link is left out of the total.
            sql &= "PaidOutTransactions.PaidOutAmount, PaidOutTransactions.CashDrawerId FROM (PaidOutReasons INNER JOIN PaidOutTransactions ON PaidOutReasons.PaidOutReasonId = "
            sql &= "PaidOutTransactions.PaidOutReasonId) INNER JOIN PaidOutVendors ON PaidOutTransactions.PaidOutVendorId = PaidOutVendors.PaidOutVendorId "
            sql &= "WHERE (((PaidOutTransactions.Archived)=0) And ((PaidOutTransactions.DrawerReset) = 0) And ((PaidOutTransactions.Void)=0) AND ((PaidOutTransactions.DrawerReset)=0) AND "
            sql &= "((PaidOutTransactions.TerminalId)= @TerminalId) AND ((PaidOutTransactions.CashDrawerId)=@CashDrawerId))"
            Using objConnection As New SqlConnection(ConnString(False))
                objConnection.Open()

                'command
                Dim command As New SqlCommand(sql, objConnection)
                ' Parameters are matched by name, so adding @TerminalId before @CashDrawerId does
                ' not change which value fills which placeholder.
                command.Parameters.AddWithValue("@TerminalId", posStationId)
                command.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)

                'read the data
                Dim rdr As SqlDataReader = Await command.ExecuteReaderAsync()
                Do While Await rdr.ReadAsync
                    ' Only PaidOutAmount feeds the total; the other selected columns are read
                    ' past. Voided payouts are already excluded by the Void = 0 condition.
                    payoutsTotal += rdr("PaidOutAmount")
                Loop

                command.Dispose()
                rdr.Close()
                objConnection.Close()
                objConnection.Dispose()
            End Using

            Return payoutsTotal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

#End Region

End Class
End Namespace
