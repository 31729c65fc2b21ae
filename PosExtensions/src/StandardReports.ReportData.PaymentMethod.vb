' Builds a text summary of how an order was paid, one line per transaction giving its type name
' and currency-formatted amount, and logs any exception and returns an empty string instead.
Imports LormeTia
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class StandardReports
    Private Shared Async Function PaymentMethod(orderId As Integer) As Task(Of String)
        Dim qry As String = "Select TransactionTypes.TransactionType, Transactions.Amount From Transactions INNER JOIN "
        qry += " TransactionTypes ON Transactions.TransactionTypeId = TransactionTypes.TransactionTypeId"
        qry += " WHERE Transactions.TicketID = @orderId"
        Dim resp As String = ""
        Try
            Using myConnection As New System.Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                myConnection.Open()
                Dim myCommand As New System.Data.SqlClient.SqlCommand(qry, myConnection)
                ' Passing the order id as a parameter keeps it out of the SQL text.
                myCommand.Parameters.AddWithValue("@orderId", orderId)
                Using reader As SqlDataReader = Await myCommand.ExecuteReaderAsync

                    Do While Await reader.ReadAsync
                        ' Each line ends with a newline, so a Cash row of 5 adds "Cash $5.00" plus
                        ' a line break, in the current culture's currency format.
                        resp += Trim(reader("TransactionType") & " " & FormatCurrency(reader("Amount")) & vbNewLine)
                    Loop
                    myCommand.Dispose()
                    reader.Close()
                    myConnection.Close()
                    myConnection.Dispose()
                    Return resp
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An order with no transactions also yields an empty string, so callers cannot tell
            ' the two apart.
            Return ""
        End Try

    End Function
End Class
