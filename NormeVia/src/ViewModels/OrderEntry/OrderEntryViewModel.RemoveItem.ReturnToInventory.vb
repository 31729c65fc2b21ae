' Checks and undoes inventory usage for the order line in SelectedOrderItem, which must be set
' before either function runs. One function asks the server whether the line or any of its
' modifiers has recorded inventory usage. The other returns the line and then its modifiers to
' inventory under the current ticket.
Imports NormeVia.ViewModels.Base
Imports LormeTia
Imports Xamarin.Forms
Imports PosExtensions
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry

    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' Short-circuits: the line's own TicketDetailsId is queried first, and modifiers are
        ''' queried one at a time only until one matches, so a match on the item costs a single
        ''' call.
        ''' </summary>
        Private Async Function InventoryUsageTicketDetailsMatch() As Task(Of Boolean)
            Try
                Dim result = Await HttpClient.InventoryUsageTicketDetailsMatch(SelectedOrderItem.TicketDetailsId)
                If result = True Then Return True

                For Each modifier In SelectedOrderItem.Modifiers
                    result = Await HttpClient.InventoryUsageTicketDetailsMatch(modifier.TicketDetailsId)
                    If result = True Then Return True
                Next
                Return False
            Catch ex As Exception
                WriteErrorLog(ex)
                ' A failed call returns the same False as "no match", so callers cannot tell an
                ' error from an item with no usage.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the item first, then each modifier. An exception is logged and rethrown, and
        ''' it skips the modifiers not yet returned.
        ''' </summary>
        Private Async Function ReturnItemsToInventory() As Task
            Try
                Await Dataservice.HttpClient.ReturnItemsToInventory(SelectedOrderItem.TicketDetailsId, False, CurrentOrderInfo.TicketId)
                For Each modifier In SelectedOrderItem.Modifiers
                    Await Dataservice.HttpClient.ReturnItemsToInventory(modifier.TicketDetailsId, False, CurrentOrderInfo.TicketId)
                Next
            Catch ex As Exception
                WriteErrorLog(ex)
                Throw
            End Try
        End Function

    End Class
End Namespace
