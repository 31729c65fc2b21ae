' Provides database lookups and one update against the credit card tables, for use around Datacap
' card processing. Each method opens its own connection from ConnString, runs one parameterized
' statement, and closes it, so no state is shared between calls. Every method catches any
' exception, logs it through ErrorLog, and returns a fallback value instead of throwing, so
' callers cannot tell a failure from a real empty result.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Common.Statics


Partial Public Class CreditCards

    ''' <summary>
    ''' Returns the MPRecordNo of the newest CreditCardTransactions row for this ticket and auth
    ''' number, or originalRecordNumber when no row matches or the query fails.
    ''' </summary>
    Public Shared Async Function DatacapGetRecordNumber(orderId As Integer, txAuthNo As String, originalRecordNumber As String) As Task(Of String)
        Try
            Dim sql As String = String.Empty
            Dim sqlReturnValue As String = String.Empty

            sql = "Select Top 1 MPRecordNo From CreditCardTransactions Where TicketId = @TicketId And TxAuthNo = @TxAuthNo Order By TransactionId Desc"
            ' Seeded with the caller's value so an empty result set returns it unchanged.
            sqlReturnValue = originalRecordNumber
            Using cnn As New SqlConnection(ConnString)
                cnn.Open()
                Dim cmd As New SqlCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@TicketId", orderId)
                ' A Nothing auth number is sent as an empty string, so it matches rows whose
                ' TxAuthNo is empty rather than rows where it is NULL.
                cmd.Parameters.AddWithValue("@TxAuthNo", If(txAuthNo, String.Empty))
                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                Do While Await reader.ReadAsync()
                    sqlReturnValue = StringOrDefault(reader("MPRecordNo"), originalRecordNumber)
                Loop
                cmd.Dispose()
                reader.Close()
                cnn.Close()
                cnn.Dispose()
            End Using
            Return sqlReturnValue
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return originalRecordNumber
        End Try
    End Function

    ''' <summary>
    ''' Writes the response's gratuity to every row matching InvoiceNo and OriginalTxAuthNo. If no
    ''' row matches, nothing changes and no error is raised.
    ''' </summary>
    Public Shared Async Function DatacapUpdateGratuityAmountOnSale(response As DatacapResponse) As Task

        Try

            Using cnn As New SqlConnection(ConnString)
                cnn.Open()
                Using cmd As New SqlCommand("Update CreditCardTransactions Set Gratuity = @Gratuity Where TicketId = @TicketId And TxAuthNo = @TxAuthNo", cnn)
                    cmd.Parameters.AddWithValue("@Gratuity", response.AmountGratuity)
                    cmd.Parameters.AddWithValue("@TicketId", response.InvoiceNo)
                    cmd.Parameters.AddWithValue("@TxAuthNo", If(response.OriginalTxAuthNo, String.Empty))
                    Await cmd.ExecuteNonQueryAsync()
                End Using
            End Using

        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller never learns that the gratuity was
            ' not saved.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns a Boolean of True if record(s) are found, and False if they aren't
    ''' </summary>
    Public Shared Async Function DuplicateCCTransactionsExist(transactionTypeId As Integer, orderId As Integer, cashDrawerId As Integer, amount As Double, card4 As Integer) As Task(Of Boolean)
        Try
            Dim dtr As SqlDataReader
            Dim retVal As Boolean = False
            Dim sql As String = String.Empty
            sql = "Select * From Transactions Where Void=0 And TicketId = @TicketId And TransactionTypeId = @TransactionTypeId" &
                  " And CashDrawerId = @CashDrawerId And Amount = @Amount And BankCheckNumber = @BankCheckNumber"
            Using cnn As New SqlConnection(ConnString)
                cnn.Open()
                Dim cmd As New SqlCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@TicketId", orderId)
                cmd.Parameters.AddWithValue("@TransactionTypeId", transactionTypeId)
                cmd.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                cmd.Parameters.AddWithValue("@Amount", amount)
                ' The card's last four digits are compared against the BankCheckNumber column.
                cmd.Parameters.AddWithValue("@BankCheckNumber", card4)
                dtr = Await cmd.ExecuteReaderAsync()
                ' HasRows answers the question without reading any row.
                retVal = dtr.HasRows
                cmd.Dispose()
                dtr.Close()
                cnn.Close()
                cnn.Dispose()
            End Using
            Return retVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed query reports no duplicate.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the pre-auth transaction id from BarTabs for the ticket, or 0 if there is no tab or
    ''' the query fails.
    ''' </summary>
    Public Shared Async Function GetBarTabPreAuthTransactionIdFromOrderId(orderId As Integer) As Task(Of Integer)
        Try
            Dim dtr As SqlDataReader
            Dim transactionId As Integer = 0
            Dim sql As String

            sql = "Select PreAuthTransactionId From BarTabs Where TicketId = @TicketId"
            Using cnn As New SqlConnection(ConnString)
                cnn.Open()
                Dim cmd As New SqlCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@TicketId", orderId)
                dtr = Await cmd.ExecuteReaderAsync()
                Do While Await dtr.ReadAsync
                    ' The query has no ordering, so when several rows match, the value from the
                    ' last row read is kept. A NULL value makes CInt throw, and the method then
                    ' returns 0.
                    transactionId = CInt(dtr("PreAuthTransactionId"))
                Loop
                cmd.Dispose()
                dtr.Close()
                cnn.Close()
                cnn.Dispose()
            End Using
            Return transactionId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function GetCardholderNameFromTxAuthNo(authNumber As String) As Task(Of String)
        Try
            Dim dtr As SqlDataReader
            Dim sql As String = String.Empty
            Dim cardmember As String = String.Empty

            ' Ascending order picks the earliest transaction that carries this auth number.
            sql = "Select Top 1 CardMember From CreditCardTransactions Where TxAuthNo = @TxAuthNo Order By TransactionId Asc"
            Using cnn As New SqlConnection(ConnString)
                cnn.Open()
                Dim cmd As New SqlCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@TxAuthNo", If(authNumber, String.Empty))
                dtr = Await cmd.ExecuteReaderAsync()
                Do While Await dtr.ReadAsync
                    ' A NULL CardMember makes CStr throw, which falls through to the catch and
                    ' returns an empty string.
                    cardmember = CStr(dtr("CardMember"))
                Loop
                cmd.Dispose()
                dtr.Close()
                cnn.Close()
                cnn.Dispose()
            End Using
            Return cardmember
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
End Class
