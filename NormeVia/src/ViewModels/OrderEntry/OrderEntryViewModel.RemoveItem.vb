' Marks the selected order item and each of its modifiers as removed when a removal reason is
' picked, then recomputes totals. Off Android, a user without the remove permission must first
' pass an override. Once the lines are changed, an inventory usage check decides whether the
' return-to-inventory prompt is shown. Any exception is logged and swallowed.
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.OrderEntry.OrderEntryViewModel
Imports CloudClient
Imports MobileEntities
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Messaging.Messages
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel

    Private Async Function RemovedItemReasonClicked(removedItemReasonId As Integer) As Task
        Try

            ' The check is skipped on Android devices, so removal there is never gated by this
            ' permission.
            If CurrentUser.CurrentPermission.AllowRemoveItems = False AndAlso SettingsHelpers.StartupParameters.IsAndroidDevice() = False Then

                ShowPermissionOverride("AllowRemoveItems")

                ' The override answer is read back from Dataservice, and False leaves the item
                ' untouched.
                If Dataservice.PermissionOverrideValue = False Then
                    Exit Function
                End If

            End If
            'Convert item to the removed one.
            'Make modifiers the same

            'Remove 
            SelectedOrderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.RemoveItem
            SelectedOrderItem.RemovedItemReasonId = removedItemReasonId
            SelectedOrderItem.VoidUserId = CurrentUser.UserId

            ' Modifiers get the same status, reason and user, so they are removed along with their
            ' item.
            For Each modifier In SelectedOrderItem.Modifiers
                modifier.ItemStatusID = LormeTia.Enums.eItemStatusID.RemoveItem
                modifier.RemovedItemReasonId = removedItemReasonId
                modifier.VoidUserId = CurrentUser.UserId
            Next
            ' Totals are recomputed only after every line carries the removed status.
            GetTotals(CurrentOrderInfo, GuestCheckList)

            QuantityVisible = False
            SelectedOrderItem.OrderItemGuid = "neworder"

            ' A lookup error reads as False, so the prompt stays hidden although the item is still
            ' removed.
            Dim isItemRecipe As Boolean = Await InventoryUsageTicketDetailsMatch()

            If StartupParameters.IsAndroidDevice() Then
                'need to close both pop ups
                WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
            End If

            ' Asked after the pops, so that on Android the question's page opens on the order and
            ' is not one of the two pages popped.
            If isItemRecipe Then
                ReturnToInventoryVisible = True
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
