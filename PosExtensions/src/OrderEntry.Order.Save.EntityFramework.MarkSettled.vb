Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry


    ''' <summary>
    ''' Marks an order as settled
    ''' </summary>
    ''' <param name="orderId"></param>
    ''' <returns></returns>
    Public Shared Async Function MarkOrderAsSettledEntityFramework(orderId As Integer) As Task
        Try


            Dim m_strCommand As String = "Update Tickets Set Settled = 1 Where TicketId = " & orderId

            ' If the update throws, the customer receipt is not refreshed.
            Await mAdo.SqlExecuteAsync(m_strCommand)

            ' Resend customer display info
            Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(orderId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MarkOrderAsSettledEntityFramework")
            ' Errors are logged and swallowed, so callers cannot tell whether the order was
            ' settled.
            Return 'nothing is returned due to the structure of this function
        End Try

    End Function


End Class
