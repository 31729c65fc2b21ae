' Computes end-of-day counts and totals for voided tickets, transactions and refunded tickets,
' running one aggregate SQL query per function against rows that are not archived. Each function
' opens its own connection from the shared connection string, reads the single result row,
' releases the command, reader and connection, and returns the value. Any exception is written to
' the error log and replaced by zero, so a caller cannot tell a failed query from a day with
' nothing to report. The functions share no state, so they can be called in any order.
Imports System.Data.SqlClient
Imports PosExtensions.Common
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    '''<summary>
    ''' End Of Day Totals Method for Voided Orders Count
    ''' </summary>  
    Private Shared Async Function EndOfDayVoidedOrdersCount() As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim intCount As Integer = 0
            sql = "Select Count(TicketId) AS CountOfTicketId "
            sql &= "FROM Tickets "
            ' Counts voided tickets that are not combined, split or archived; unlike
            ' EndOfDayVoidsCount, it does not require the ticket to be settled.
            sql &= "Where Void=1 And Combined=0 And Split=0 And Archived=0"

            Dim myconn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myconn.Open()
            Dim mycmd As New SqlCommand(sql, myconn)
            Dim rdr As SqlDataReader = Await mycmd.ExecuteReaderAsync
            ' COUNT always yields exactly one row, so this loop runs once and keeps that value,
            ' with 0 passed as the default to IntOrDefault.
            While Await rdr.ReadAsync
                intCount = DbHelpers.IntOrDefault(rdr("CountOfTicketId"), 0)
            End While
            mycmd.Dispose()
            rdr.Close()
            myconn.Close()
            myconn.Dispose()

            Return intCount

        Catch ex As Exception
            ' A failed query or connection is logged and reported as zero rather than thrown to
            ' the caller.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    '''<summary>
    ''' End Of Day Totals Method for gets the number of Transactions
    ''' </summary>  
    Private Shared Async Function EndOfDayTransactionsCount() As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim intCount As Integer = 0
            sql = "SELECT Count(Transactions.TransactionId) AS CountOfTransactionId "
            sql &= "FROM Transactions "
            ' Leaves out transactions that are voided or archived.
            sql &= "WHERE (Transactions.Void=0) AND (Transactions.Archived=0)"

            Dim myconn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myconn.Open()
            Dim mycmd As New SqlCommand(sql, myconn)
            Dim rdr As SqlDataReader = Await mycmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                intCount = DbHelpers.IntOrDefault(rdr("CountOfTransactionId"), 0)
            End While
            mycmd.Dispose()
            rdr.Close()
            myconn.Close()
            myconn.Dispose()

            Return intCount

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' End Of Day Totals Method to Get the total count of all Voids.
    ''' </summary>
    Private Shared Async Function EndOfDayVoidsCount() As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim intCount As Integer = 0
            sql = "SELECT Count(TicketId) AS CountOfTicketId "
            sql &= "FROM Tickets "
            ' Counts only voided tickets that are also settled, so the result can differ from
            ' EndOfDayVoidedOrdersCount, which ignores settlement but excludes combined and split
            ' tickets.
            sql &= "WHERE (Archived=0) AND (Settled<>0) AND (Void<>0)"

            Dim myconn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myconn.Open()
            Dim mycmd As New SqlCommand(sql, myconn)
            Dim rdr As SqlDataReader = Await mycmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                intCount = DbHelpers.IntOrDefault(rdr("CountOfTicketId"), 0)
            End While
            mycmd.Dispose()
            rdr.Close()
            myconn.Close()
            myconn.Dispose()

            Return intCount

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' End Of Day Totals Method to Get the total value of all Voids.
    ''' </summary>
    Private Shared Async Function EndOfDayVoidsTotal(ByVal vatTax As Boolean, ByVal includeGratuities As Boolean) As Task(Of Double)
        Try
            Dim sql As String = String.Empty
            Dim sumVoids As Double = 0

            ' Each ticket's value is its subtotal plus taxes, delivery charge, surcharge and
            ' gratuity, minus its discount. SUM gives null when no ticket matches, and
            ' DoubleOrDefault below receives 0 as the fallback.
            sql = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[DeliveryCharge]+[SurchargeAmount]+[GratuityAmount]) AS SumOfVoids "
            ' The Replace calls below look for the exact text "+[GratuityAmount]" and
            ' "+[Tax1]+[Tax2]+[Tax3]", so edits to the expression must keep those fragments
            ' unchanged or the preferences will silently stop having any effect. For example, with
            ' vatTax True and includeGratuities False, the expression becomes
            ' Subtotal-Discount+DeliveryCharge+SurchargeAmount.
            sql &= "FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void<>0)"

            'Include Tips Company Wide Pref
            If includeGratuities = False Then sql = sql.Replace("+[GratuityAmount]", String.Empty)

            'Include VAT Tax Company Wide Pref
            If vatTax = True Then sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)

            Dim myconn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myconn.Open()
            Dim mycmd As New SqlCommand(sql, myconn)
            Dim rdr As SqlDataReader = Await mycmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                ' The result is one aggregate row, so the loop assigns sumVoids once.
                sumVoids = DbHelpers.DoubleOrDefault(rdr("SumOfVoids"), 0)
            End While
            mycmd.Dispose()
            rdr.Close()
            myconn.Close()
            myconn.Dispose()

            Return sumVoids

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' End Of Day Totals Method to Get the total count of all Refunded Tickets.
    ''' </summary>
    Private Shared Async Function EndOfDayRefundsCount() As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim intCount As Integer = 0
            sql = "SELECT Count(TicketId) AS CountOfTicketId "
            sql &= "FROM Tickets "
            ' A ticket counts as refunded when its RefundId is positive, whatever its void or
            ' settled flags are.
            sql &= "WHERE (Archived=0) AND (RefundId>0)"

            Dim myconn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myconn.Open()
            Dim mycmd As New SqlCommand(sql, myconn)
            Dim rdr As SqlDataReader = Await mycmd.ExecuteReaderAsync
            While Await rdr.ReadAsync
                intCount = DbHelpers.IntOrDefault(rdr("CountOfTicketId"), 0)
            End While
            mycmd.Dispose()
            rdr.Close()
            myconn.Close()
            myconn.Dispose()

            Return intCount

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
End Namespace
