' Splits one ticket into a new ticket per guest. Each DTO is saved as a new order, that guest's
' detail lines are moved onto it, its total is rounded, and the original ticket is marked void and
' split. It returns the new ticket ids, or Nothing after logging an error.
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities.MiscUtilities
Partial Public Class OrderEntry

    Public Shared Async Function SplitByGuest(dto As List(Of SubmitOrderDTO)) As Task(Of IEnumerable(Of Integer))

        Try
            Dim newTickets As New List(Of Integer)
            Dim newTicketId As Integer = 0
            For Each Ticket In dto
                newTicketId = Await OrderEntry.SaveOrder(Ticket)
                newTickets.Add(newTicketId)

                Await mAdo.SqlExecuteAsync($"Update TicketDetails Set TicketId = {newTicketId} Where  TicketId = {Ticket.OriginalOrderId} And GuestId = {Ticket.GuestId} And TicketDetailsId > {Ticket.MaximumTicketDetailsId}")
                Await RoundOrderTotal(newTicketId, Ticket.RoundFactor)
                Dim splitText As String = If(Ticket.SplitByGuestText, "").Replace("'", "''")
                ' The original ticket is rewritten on every pass, so its notes, user and void
                ' reason end up taken from the last DTO.
                Await mAdo.SqlExecuteAsync($"Update Tickets Set Notes = '{splitText}', Void = 1, Split = 1, SplitUserId = {Ticket.UserId}, VoidReasonId = {Ticket.SplitVoidReasonId} Where TicketId = {Ticket.OriginalOrderId}")
            Next

            Return newTickets
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
