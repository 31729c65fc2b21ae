' Handles a ticket's card payments. One method collects order notes that carry a signature-slip
' marker, two mark matching transaction rows as void by ticket and card number, and two read one
' value back from the card transaction table. Each method catches its own exceptions, writes them
' to the error log under its own name and returns a fallback (an empty list, False or zero)
' instead of throwing. The methods keep no state between calls.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.Entity
Imports Newtonsoft.Json.Linq

Partial Public Class CreditCards

    Public Shared Async Function OrderNotesSignatureSlips(orderId As Integer) As Task(Of IEnumerable(Of String))
        Try

            Dim rt As New List(Of String)
            Using ndc As New AppDBContext
                ' Loads every note for the ticket and filters them in memory. Notes that are
                ' Nothing are skipped, and any note containing the marker anywhere in its text is
                ' returned whole.
                For Each rec As OrderNote In Await ndc.OrderNotes.Where(Function(x) x.TicketId = orderId).ToListAsync
                    If rec.Note IsNot Nothing Then
                        If rec.Note.Contains("---signature-slip---") Then rt.Add(rec.Note)
                    End If
                Next
            End Using
            Return rt
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "OrderNotesSignatureSlips")
            ' An error returns an empty list, so callers cannot tell a failure from a ticket with
            ' no slips.
            Return New List(Of String)
        End Try
    End Function

    Public Shared Async Function VoidExistingDataCapPostAuthTransactions(orderId As Integer, card4 As Integer) As Task(Of Boolean)
        Try
            ' Sets Void on every Transactions row for the ticket whose BankCheckNumber equals
            ' card4. True only means the statement ran without throwing, not that any row changed.
            Await mAdo.SqlExecuteAsync("Update Transactions Set Void = 1 Where TicketId = " & orderId & " And BankCheckNumber = " & card4)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "VoidExistingDataCapPostAuthTransactions")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Voids the CreditCardTransactions rows for the ticket and Card4, leaving rows with
    ''' TransactionTypeId 4 untouched. Returns False only when the statement throws.
    ''' </summary>
    Public Shared Async Function VoidExistingPostAuths(orderId As Integer, card4 As Integer) As Task(Of Boolean)
        Try
            '--- void any old postauth transactions 
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Void = 1 Where TransactionTypeId <> 4" &
                                           " And Card4 = " & card4 & " And TicketId = " & orderId)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "VoidExistingPostAuths")
            Return False
        End Try
    End Function

    Public Shared Async Function ccUserIdFromTransactionId(transactionId As Integer, isCashier As Boolean) As Task(Of Integer)
        Try
            Dim rdr As SqlDataReader
            Dim cmd As SqlCommand
            Dim cnn As SqlConnection
            Dim sql As String = String.Empty
            Dim retVal As Integer = 0
            ' When isCashier is True, the user stored on the transaction row is used. Otherwise
            ' the query joins through Tickets to Users to take the ticket's user.
            If isCashier = True Then
                sql = "Select UserId From CreditCardTransactions Where TransactionId = " & transactionId
            Else
                sql = "Select Users.UserId From (Users Inner Join Tickets ON Users.UserId = Tickets.UserId) Inner Join CreditCardTransactions "
                sql &= "ON Tickets.TicketId = CreditCardTransactions.TicketId Where CreditCardTransactions.TransactionId = " & transactionId
            End If
            cnn = New SqlConnection(ConnectionString.ConnString)
            Using cnn
                cnn.Open()
                cmd = New SqlCommand(sql, cnn)
                Using cmd
                    rdr = Await cmd.ExecuteReaderAsync
                    Using rdr
                        ' Each row overwrites retVal, so the last row read wins. No row leaves 0,
                        ' the same value returned on error.
                        Do While Await rdr.ReadAsync
                            ' The column value is converted to Integer implicitly, so a DBNull or
                            ' non-numeric value throws and ends in the catch, returning 0.
                            retVal = rdr.Item("UserId")
                        Loop
                        cmd.Dispose()
                        rdr.Close()
                        cnn.Close()
                        cnn.Dispose()
                    End Using
                End Using
            End Using
            Return retVal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ccUserIdFromTransactionId")
            Return 0
        End Try
    End Function

    Public Shared Async Function GetOriginalAmountDatacap(orderId As Integer, card4 As Integer) As Task(Of Double)
        Try
            Dim rdr As SqlDataReader
            Dim cmd As SqlCommand
            Dim cnn As SqlConnection
            Dim sql As String = String.Empty
            Dim rt As Double = 0
            sql = "Select TxAmount From CreditCardTransactions Where TicketId = " & orderId & " And Card4 = " & card4 & " Order By TransactionId Asc"
            cnn = New SqlConnection(ConnectionString.ConnString)
            Using cnn
                cnn.Open()
                cmd = New SqlCommand(sql, cnn)
                Using cmd
                    rdr = Await cmd.ExecuteReaderAsync
                    Using rdr
                        ' Rows arrive in ascending TransactionId order and each overwrites rt, so
                        ' the result is the amount of the highest TransactionId. For example,
                        ' transaction 10 for 25.00 and transaction 12 for 30.00 return 30.00, and
                        ' no match returns 0.
                        Do While Await rdr.ReadAsync
                            rt = rdr.Item("TxAmount")
                        Loop
                        cmd.Dispose()
                        rdr.Close()
                        cnn.Close()
                        cnn.Dispose()
                    End Using
                End Using
            End Using
            Return rt
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetOriginalAmountDatacap")
            Return 0.0
        End Try
    End Function

End Class
