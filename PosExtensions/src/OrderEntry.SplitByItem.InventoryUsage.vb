Imports SettingsHelpers
Imports LormeTia
Partial Public Class OrderEntry
    ''' <summary>
    ''' Each original line hands its inventory usage to the first new line that has its
    ''' TicketDetailsId as ParentDetailId and the same ItemId. Lines with no match keep their
    ''' usage. The first error is logged and stops the remaining updates.
    ''' </summary>
    Private Shared Async Function UpdateInventoryUsageTicketIds(originalOrderDetails As List(Of LormeTia.TicketDetail), newOrderDetails As List(Of LormeTia.TicketDetail)) As Task

        Try

            Dim matchingTicket As TicketDetail

            For Each originalDetail In originalOrderDetails
                matchingTicket = newOrderDetails.FirstOrDefault(Function(td) td.ParentDetailId = originalDetail.TicketDetailsId AndAlso td.ItemId = originalDetail.ItemId)

                If matchingTicket Is Nothing Then Continue For

                ' Usage rows are selected by OriginalTicketDetailsId, not by the TicketDetailsId
                ' used for matching above.
                Await sqlexecuteAsync($"Update InventoryUsage Set TicketDetailsId = {CStr(matchingTicket.TicketDetailsId)}" &
                                  $" Where TicketDetailsId = {CStr(originalDetail.OriginalTicketDetailsId)}")
            Next


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UpdateInventoryUsageTicketIds))
        End Try


    End Function

End Class
