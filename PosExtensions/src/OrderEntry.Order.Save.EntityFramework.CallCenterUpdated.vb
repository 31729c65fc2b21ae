' Marks a ticket as updated by setting its OrderUpdated column to 1; any database error is logged
' rather than rethrown.
Imports PosExtensions.Common
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

    Private Shared Async Function CallCenterOrderUpdatedEntityFramework(orderId As Integer) As Task
        Try
            Await mAdo.SqlExecuteAsync("Update Tickets Set OrderUpdated = 1 Where TicketId = " & orderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
