' Computes money figures for a ticket from the Tickets, Transactions and CreditCardTransactions
' tables, and checks whether a ticket has any non-void payments. GetTicketBalance builds on
' GetTicketTotal: it totals what has been paid, including pre-auths that mPreAuths reports as
' still open, and subtracts that from the bill total. Each function opens its own connection from
' SettingsHelpers.ConnectionString and passes the ticket id as a SQL parameter. On any exception
' it writes to the error log and returns 0 or False instead of throwing.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Public Module OrderFunctions

    ''' <summary>
    ''' Returns the bill total minus the paid amount, both rounded to cents. Example: the bill is
    ''' 50.00, and one transaction of 30.00 with a 2.00 cash discount and no fees gives 32.00. An
    ''' open pre-auth of 10.00 brings the paid amount to 42.00, so the result is 8.00. Overpayment
    ''' gives a negative result.
    ''' </summary>
    Public Async Function GetTicketBalance(orderId As Integer, vatTax As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Try
            Dim sSQL As String = String.Empty
            Dim dTotal As Double = 0.0

            sSQL = "SELECT [Amount]+[CashDiscount] AS TxAmount, TransactionTypeID, CreditCardFees " _
                & "FROM Transactions WHERE (TicketId=@TicketId) AND (Void=0) AND "
            ' Transaction types 11, 12, 15, 16, 17 and 19 are left out of the paid sum, and every
            ' other type counts.
            sSQL &= "(TransactionTypeId<=10 Or TransactionTypeId=18 Or TransactionTypeId=13 Or TransactionTypeId=14 Or TransactionTypeId>19)"

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
            cn.Open()

            cmd = New SqlCommand(sSQL, cn)
            cmd.Parameters.AddWithValue("@TicketId", orderId)
            dr = Await cmd.ExecuteReaderAsync()
            While Await dr.ReadAsync
                ' Card fees are subtracted, so only the amount applied to the bill counts; 0 is
                ' the fallback value for each column.
                dTotal += PosExtensions.Common.DbHelpers.DoubleOrDefault(dr("TxAmount"), 0) _
                    - PosExtensions.Common.DbHelpers.DoubleOrDefault(dr("CreditCardFees"), 0)
            End While

            ' The first reader and connection are closed before the variables are reused for the
            ' second query, so Finally only cleans up the last ones assigned.
            cmd.Dispose()
            dr.Close()
            cn.Close()
            cn.Dispose()

            sSQL = "Select TransactionId, TxAmount From CreditCardTransactions Where TicketId = @TicketId And Void = 0 And TransactionTypeId = 4"

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
            cn.Open()

            cmd = New SqlCommand(sSQL, cn)
            cmd.Parameters.AddWithValue("@TicketId", orderId)
            dr = Await cmd.ExecuteReaderAsync()
            While Await dr.ReadAsync
                ' Only pre-auths that mPreAuths reports as still open count toward the paid
                ' amount.
                If Await mPreAuths.PreAuthClosed(dr("TransactionId")) = True Then
                    'Do not process closed Pre-Auths
                Else
                    dTotal += dr("TxAmount")
                End If
            End While

            cmd.Dispose()
            dr.Close()
            cn.Close()
            cn.Dispose()

            Dim dBillTotal As Double = Await OrderFunctions.GetTicketTotal(orderId, vatTax)
            ' FormatNumber yields strings, and the subtraction converts them back to Double, so
            ' each side is rounded to two decimals before the difference is taken.
            Return FormatNumber(FormatNumber(dBillTotal, 2) - FormatNumber(dTotal, 2), 2)
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetTicketBalance")

            ' A zero result can also mean the lookup failed, because the error is only logged.
            Return 0.0
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Function

    Public Async Function GetTicketTaxTotal(ticketId As Integer) As Task(Of Double)
        Try
            Dim sSQL As String = String.Empty
            Dim dTaxTotal As Double = 0.0

            ' The sum covers the tax columns only. A NULL in any column makes the
            ' whole sum NULL, the assignment below then throws, and 0 is returned.
            sSQL = "Select Tax1+Tax2+Tax3+BarTaxInc1+BarTaxInc2+BarTaxInc3 As TotalTax From Tickets Where TicketId = @TicketId"

            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                cn.Open()

                Dim cmd As New SqlCommand(sSQL, cn)
                cmd.Parameters.AddWithValue("@TicketId", ticketId)
                Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                ' If no ticket row matches, the loop never runs and 0 is returned.
                While Await dr.ReadAsync
                    dTaxTotal = dr("TotalTax")
                End While

                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return dTaxTotal
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetTicketTaxTotal")

            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Computes subtotal minus discount plus gratuity, surcharge and delivery, each rounded to two
    ''' decimals, and adds taxes only when vatTax is False. Example: 20.00 - 2.00 + 3.00 + 0 + 0 =
    ''' 21.00; adding taxes of 1.60 gives 22.60, while the total stays 21.00 when vatTax is True.
    ''' </summary>
    Public Async Function GetTicketTotal(orderId As Integer, vatTax As Boolean) As Task(Of Double)
        Try
            Dim sSQL As String = String.Empty
            Dim dTotal As Double = 0.0
            Dim dBillTotal As Double = 0.0

            sSQL = "Select Subtotal, Tax1, Tax2, Tax3, Discount, GratuityAmount, SurchargeAmount, DeliveryCharge " _
                & "From Tickets Where TicketId=@TicketId"

            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                cn.Open()

                Dim cmd As New SqlCommand(sSQL, cn)
                cmd.Parameters.AddWithValue("@TicketId", orderId)
                Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                While Await dr.ReadAsync
                    dTotal = FormatNumber(CDbl(FormatNumber(dr("Subtotal"), 2)) - CDbl(FormatNumber(dr("Discount"), 2)) + CDbl(FormatNumber(dr("GratuityAmount"), 2)) + CDbl(FormatNumber(dr("SurchargeAmount"), 2)) + CDbl(FormatNumber(dr("DeliveryCharge"), 2)), 2)
                    If vatTax = False Then dTotal += FormatNumber(CDbl(FormatNumber(dr("Tax1"), 2)) + CDbl(FormatNumber(dr("Tax2"), 2)) + CDbl(FormatNumber(dr("Tax3"), 2)), 2)

                    ' Only the last row read is returned, and with no matching ticket the result
                    ' stays 0.
                    dBillTotal = dTotal
                End While

                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return dBillTotal
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetTicketTotal")

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the ticket has any card transaction that is not voided.
    ''' </summary>
    Public Async Function TicketHasCreditCardTransactions(ticketId As Integer) As Task(Of Boolean)
        Try
            Dim sSQL As String = String.Empty
            Dim bResult As Boolean = False

            sSQL = "Select Top 1 TransactionId From CreditCardTransactions Where Void = 0 And TicketId = @TicketId"

            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                cn.Open()

                Dim cmd As New SqlCommand(sSQL, cn)
                cmd.Parameters.AddWithValue("@TicketId", ticketId)
                Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                ' HasRows is enough because the query only asks whether a row exists, so no row is
                ' read.
                bResult = dr.HasRows

                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return bResult
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TicketHasCreditCardTransactions")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Performs the same existence check against the Transactions table, with no filter on
    ''' transaction type, unlike the sum in GetTicketBalance.
    ''' </summary>
    Public Async Function TicketHasTransactions(ticketId As Integer) As Task(Of Boolean)
        Try
            Dim sSQL As String = String.Empty
            Dim bResult As Boolean = False

            sSQL = "Select Top 1 TransactionId From Transactions Where Void = 0 And TicketId = @TicketId"

            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                cn.Open()

                Dim cmd As New SqlCommand(sSQL, cn)
                cmd.Parameters.AddWithValue("@TicketId", ticketId)
                Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                bResult = dr.HasRows

                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return bResult
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TicketHasTransactions")

            Return False
        End Try
    End Function

End Module
