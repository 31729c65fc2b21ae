' Marks a ticket as checked in, then hides the bar tabs on that ticket, and returns the id or 0
' after logging an exception.
Imports LormeTia

Partial Public Class OrderEntry

    Public Shared Async Function CheckInOrderEntityFramework(orderId As Integer) As Task(Of Integer)
        Try
            Await mAdo.SqlExecuteAsync("Update Tickets Set CheckIn = 1 Where TicketId = " & orderId)
            Await mAdo.SqlExecuteAsync("Update BarTabs Set Hide = 1 Where TicketId = " & orderId.ToString)
            Return orderId
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
