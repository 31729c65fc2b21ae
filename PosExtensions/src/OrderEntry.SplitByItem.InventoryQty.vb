' For one ticket, copies each detail line's Quantity into InventoryAddedQty so the two match; any
' database error is logged rather than rethrown.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    Private Shared Async Function UpdateInventoryAddedQty(ticketId As Integer) As Task
        Try
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set InventoryAddedQty = Quantity Where ticketId = " & ticketId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
