' Looks up card transactions in SQL Server to support pre-authorization capture and tip handling
' on a ticket. Each function opens its own connection from ConnString(False), runs one SELECT, and
' returns either a value from the first row or only whether any row matched. Failures are written
' to the error log under the function's name and returned as 0, 0.0 or False, so a caller cannot
' tell an error apart from "nothing found". The functions share no state and can be called in any
' order.
Imports System.Data.SqlClient
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Public Module mPreAuths
    ''' <summary>
    ''' Returns the gratuity on the newest non-void transaction of the given ticket and Card4 value.
    ''' The type searched for depends on the original transaction, and the result is 0.0 when no row
    ''' matches.
    ''' </summary>
    Public Async Function CaptureGratuityAmount(TicketId As Integer, Card4 As String, Amount As Double, OriginalTransactionType As Integer) As Task(Of Double) 'For retrieving current amount

        Try

            Dim SELECTSQL As String = String.Empty
            Dim dr As SqlDataReader
            Dim dCurGrat As Double = 0.0

            Dim lTransType As Integer
            ' If the original was a CaptureTransaction, the lookup is for an Adjustment row; for
            ' any other original type it is for a PreAuthCapture row.
            If OriginalTransactionType = CreditCardTransTypes.CaptureTransaction Then
                lTransType = CreditCardTransTypes.Adjustment
            Else
                lTransType = CreditCardTransTypes.PreAuthCapture
            End If

            'Note: this is used for capture check and Sales transactions

            SELECTSQL = "Select Gratuity From CreditCardTransactions Where Void = 0 And TicketId = " & TicketId & " And Card4 = @Card4 And TransactionTypeId = " & lTransType & " Order By TransactionId Desc"

            Using dbConn As SqlConnection = New SqlConnection(ConnString(False))
                dbConn.Open()
                Using dbCmd As SqlCommand = New SqlCommand(SELECTSQL, dbConn)
                    dbCmd.Parameters.AddWithValue("@Card4", Card4)
                    dr = Await dbCmd.ExecuteReaderAsync
                    Using dr
                        ' Rows come back ordered by TransactionId descending, so the first row
                        ' read is the most recent one, and Exit Do stops after it.
                        Do While Await dr.ReadAsync
                            ' If Gratuity is DBNull, CDbl throws; the Catch block then logs the
                            ' error and returns 0.0.
                            dCurGrat = CDbl(dr.Item("Gratuity"))
                            Exit Do
                        Loop
                        dbCmd.Dispose()
                        dr.Close()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using
                End Using
            End Using

            Return dCurGrat

        Catch ex As Exception

            WriteErrorLog(ex, "CaptureGratuityAmount")
            ' This is the same value returned when no row matches, so callers see a failure as a
            ' zero gratuity.
            Return 0.0

        End Try

    End Function
    ''' <summary>
    ''' True only when the transaction id exists and its Captured value is nonzero. An unknown id
    ''' gives False, the same as an uncaptured one.
    ''' </summary>
    Public Async Function PreAuthClosed(lTransactionId As Integer) As Task(Of Boolean)

        'Function is actually checking to see if the transaction has been Captured (Clearing houses only)

        Try

            Dim SELECTSQL As String = String.Empty
            Dim dr As SqlDataReader
            Dim sResult As Boolean = False

            SELECTSQL = "Select Captured From CreditCardTransactions Where TransactionId = " & lTransactionId & " And Captured <> 0"

            Using dbConn As SqlConnection = New SqlConnection(ConnString(False))
                dbConn.Open()
                Using dbCmd As SqlCommand = New SqlCommand(SELECTSQL, dbConn)
                    dr = Await dbCmd.ExecuteReaderAsync
                    Using dr
                        ' Only row existence is checked, and no row is read.
                        sResult = dr.HasRows
                        dbCmd.Dispose()
                        dr.Close()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using
                End Using
            End Using

            Return sResult

        Catch ex As Exception

            WriteErrorLog(ex, "PreAuthClosed")
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Returns the TransactionId of the newest non-void row with TransactionTypeId 5 for this
    ''' ticket and Card4, or 0 if there is none.
    ''' </summary>
    Public Async Function PreviousCaptureTransactionId3rdParty(TicketId As Integer, Card4 As Integer) As Task(Of Integer) 'For retrieving current amount

        Try

            Dim SELECTSQL As String = String.Empty
            Dim dr As SqlDataReader
            Dim lTransactionId As Integer = 0

            'Note: this is used for capture check and Sales transactions

            SELECTSQL = "Select TransactionId From CreditCardTransactions Where TicketId = " & TicketId & " And Card4 = " & Card4 & " And TransactionTypeId = 5 And Void = 0 Order By TransactionId Desc"

            Using dbConn As SqlConnection = New SqlConnection(ConnString(False))
                dbConn.Open()
                Using dbCmd As SqlCommand = New SqlCommand(SELECTSQL, dbConn)
                    dr = Await dbCmd.ExecuteReaderAsync
                    Using dr
                        ' The descending order plus Exit Do keeps only the highest id.
                        Do While Await dr.ReadAsync
                            lTransactionId = CInt(dr.Item("TransactionId"))
                            Exit Do
                        Loop
                        dbCmd.Dispose()
                        dr.Close()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using
                End Using
            End Using

            Return lTransactionId

        Catch ex As Exception

            WriteErrorLog(ex, "PreviousCaptureTransactionId3rdParty")
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' True unless the id matches a row that is neither captured nor void. A captured, voided or
    ''' nonexistent id all give True.
    ''' </summary>
    Public Async Function TipAlreadyAdded(lTransactionId As Integer) As Task(Of Boolean)

        'Function checking to see if this transaction has already been captured (so a tip won't be given)

        Try

            Dim SELECTSQL As String = String.Empty
            Dim dr As SqlDataReader
            Dim sResult As Boolean = False

            SELECTSQL = "Select TransactionId From CreditCardTransactions Where TransactionId = " & lTransactionId & " And Captured = 0 and Void = 0"

            Using dbConn As SqlConnection = New SqlConnection(ConnString(False))
                dbConn.Open()
                Using dbCmd As SqlCommand = New SqlCommand(SELECTSQL, dbConn)
                    dr = Await dbCmd.ExecuteReaderAsync
                    Using dr
                        ' The result inverts HasRows: finding an open, uncaptured row means no tip
                        ' has been added yet.
                        sResult = Not dr.HasRows
                        dbCmd.Dispose()
                        dr.Close()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using
                End Using
            End Using

            Return sResult

        Catch ex As Exception

            WriteErrorLog(ex, "TipAlreadyAdded")
            ' A query failure returns False, which reads as "tip not yet added".
            Return False

        End Try

    End Function
End Module
