' Loads the transactions of one order that have not been voided.
Imports LormeTia
Imports SettingsHelpers
Partial Public Class OrderEntry
    ''' <summary>
    ''' gets all order transactions that are not voided 
    ''' </summary>
    Public Shared Function OrderTransactions(orderId As Integer) As List(Of Transaction)
        Try
            Using db As New AppDBContext
                ' ToList runs the query before the context is disposed, and it keeps only rows
                ' whose Void equals 0.
                Return db.Transactions.Where(Function(x) x.TicketId = orderId AndAlso x.Void = 0).ToList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(OrderTransactions))
            ' A failure returns Nothing, not an empty list.
            Return Nothing
        End Try
    End Function

End Class
