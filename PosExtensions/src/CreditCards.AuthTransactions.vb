' Reads and records credit card transaction data in the POS database. Three lookups return a value
' from the newest matching CreditCardTransactions row. SaveBarTabPreAuth inserts a BarTabs row,
' reads its id back by ticket, and then writes that id onto the ticket and the card transaction.
' Each method opens its own connection from ConnectionString.ConnString(False). On any exception a
' method returns 0 or an empty string.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class CreditCards

    '\\Pos Db
#Region "Functions"

    Public Shared Async Function GetDatacapPostAuthAmountFromAuthNumber(authNumber As String) As Task(Of Double)
        Try
            Dim qry As String = String.Empty
            Dim PreAuthSalePrice As Double = 0

            ' Top 1 with TransactionId descending picks the most recent non-void row for this auth
            ' number. If no row matches, PreAuthSalePrice stays 0.
            qry = "Select Top 1 TxAmount From CreditCardTransactions Where Void = 0 And TxAuthNo = @authNumber Order By TransactionId Desc"

            Dim conn As New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim sqlCmd2 As New SqlCommand(qry, conn)
            ' A null auth number is sent as an empty string, so the parameter always carries a
            ' value.
            sqlCmd2.Parameters.AddWithValue("@authNumber", If(authNumber, String.Empty))
            Dim sqlReader2 As SqlDataReader = Await sqlCmd2.ExecuteReaderAsync
            While Await sqlReader2.ReadAsync
                ' The column value is converted implicitly to Double. A database NULL would throw
                ' here, and the Catch then returns 0.
                PreAuthSalePrice = sqlReader2("TxAmount")
            End While
            sqlCmd2.Dispose()
            sqlReader2.Close()
            conn.Close()
            conn.Dispose()

            Return PreAuthSalePrice
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function GetDatacapPostAuthReferenceNumberFromAuthNumber(authNumber As String) As Task(Of String)
        Try
            Dim qry As String = String.Empty
            Dim RefNum As String = String.Empty

            ' This uses the same row selection as the amount lookup, so for one auth number both
            ' methods read the same transaction.
            qry = "Select Top 1 TxReference From CreditCardTransactions Where Void = 0 And TxAuthNo = @authNumber Order By TransactionId Desc"

            Dim conn As New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim sqlCmd2 As New SqlCommand(qry, conn)
            sqlCmd2.Parameters.AddWithValue("@authNumber", If(authNumber, String.Empty))
            Dim sqlReader2 As SqlDataReader = Await sqlCmd2.ExecuteReaderAsync
            While Await sqlReader2.ReadAsync
                ' If no row matches, RefNum stays empty, which matches the failure return.
                RefNum = sqlReader2("TxReference")
            End While
            sqlCmd2.Dispose()
            sqlReader2.Close()
            conn.Close()
            conn.Dispose()

            Return RefNum
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Async Function NewCreditCardTransactionId(card4 As Integer) As Task(Of Integer)
        Try
            Dim query As String = String.Empty
            Dim creditCardTransactionId As Integer = 0

            ' Unlike the auth-number lookups, this has no Void filter, so voided rows can be
            ' returned. If there are no rows, the result is 0.
            query = "Select Top 1 TransactionId From CreditCardTransactions Where Card4 = " & card4.ToString() & " Order By TransactionId Desc"

            Dim conn As New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim cmd As New SqlCommand(query, conn)
            Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync
            While Await reader.ReadAsync
                creditCardTransactionId = reader.Item("TransactionId")
            End While
            cmd.Dispose()
            reader.Close()
            conn.Close()
            conn.Dispose()

            Return creditCardTransactionId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function SaveBarTabPreAuth(cardMember As String, amount As Double, ccTransactionId As Integer, orderId As Integer) As Task(Of Integer)
        Try
            Dim barTabId As Integer = 0
            Dim query As String = String.Empty

            query = "Insert Into BarTabs (CustomerName, PreAuthTransactionId, TicketId, Amount, Hide) Values ('"
            ' Apostrophes in the customer name are doubled so they stay inside the SQL literal. A
            ' null name is stored as empty.
            query &= If(cardMember, String.Empty).Replace("'", "''") & "'," & ccTransactionId.ToString() & "," & orderId.ToString() & "," & amount & ", 0)"
            Await mAdo.SqlExecuteAsync(query)

            ' The loop keeps the last BarTabId returned for this ticket. If no row is found,
            ' barTabId stays 0.
            query = "Select BarTabId From BarTabs Where TicketId = " & orderId.ToString()

            Dim conn As New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()
            Dim sqlCmd As New SqlCommand(query, conn)
            Dim sqlReader As SqlDataReader = Await sqlCmd.ExecuteReaderAsync
            While Await sqlReader.ReadAsync
                barTabId = DbHelpers.IntOrDefault(sqlReader.Item("BarTabId"), 0)
            End While
            sqlCmd.Dispose()
            sqlReader.Close()
            conn.Close()
            conn.Dispose()

            ' The ticket and the card transaction are linked only after the tab id is known. A 0
            ' id is written as is.
            query = "Update Tickets Set BarTabId = " & barTabId.ToString() & " Where TicketId = " & orderId.ToString()
            Await mAdo.SqlExecuteAsync(query)

            query = "Update CreditCardTransactions Set BarTabId = " & barTabId.ToString() & " Where TransactionId = " & ccTransactionId.ToString()
            Await mAdo.SqlExecuteAsync(query)

            Return barTabId
        Catch ex As Exception
            ' Unlike the lookups, this failure is not logged. Statements that already ran are not
            ' undone, so a 0 can follow a completed insert.
            Return 0
        End Try
    End Function
#End Region

End Class
