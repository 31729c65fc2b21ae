' Reports whether an order still has any line item in the active time-based status.
Imports SettingsHelpers
Imports PosExtensions.Common
Imports LormeTia
Imports System.Data.Entity

Partial Public Class OrderEntry

    Public Shared Async Function OrderHasOpenTimeSessions(orderId As Integer) As Task(Of Boolean)
        Try
            Using db As New AppDBContext()
                ' The count runs in the database, so no rows are loaded.
                Dim count = Await db.TicketDetails.CountAsync(Function(x) x.TicketId = orderId AndAlso x.ItemStatusID = eItemStatusID.TimeBasedActive)
                Return count > 0
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "OrderHasOpenTimeSessions")
            ' On error the order is treated as having no open sessions.
            Return False
        End Try
    End Function

End Class
