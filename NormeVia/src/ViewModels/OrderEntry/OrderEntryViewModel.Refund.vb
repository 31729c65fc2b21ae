Imports LormeTia
Imports NormeVia.ViewModels.OrderEntry.OrderEntryViewModel
Imports CloudClient
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Messaging.Messages
Imports MobileEntities
Imports PosExtensions.Utilities
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports Xamarin.Essentials
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Async Function RefundReasonClicked(refundReasonId As Integer) As Task
        Try
            'Force saving of refund and return to inventory
            Dim refundAmount As Double = CurrentOrderInfo.OrderTotal
            Dim printReceipt As Boolean = PrintReceiptButtonValue
            Dim returnToInventory As Boolean = RefundReturnToInventory

            Dim refund As New Refund With {
                .IsSynced = False,
                .Archived = False,
                .CashDrawerId = 1,
                .DrawerReset = False,
                .TerminalId = MiscUtilities.GetPosStationId(),
                .DrawerResetId = 0,
                .PaymentTypeId = 1,
                .RefundAmount = refundAmount,
                .RefundReasonId = refundReasonId,
                .TicketId = 0,
                .UserId = CurrentUser.UserId,
                .RefundType = 0,
                .Void = False,
                .TimeDateStamp = Now
            }


            'Save the refund entry
            Dim refundId As Integer
            refundId = Await HttpClient.SaveRefund(refund)
            ' The calls answer 0 or False on a failure; the refund then stops there (see the Catch).
            If refundId = 0 Then Throw New Exception("The refund was not saved.")

            'Submit the original order
            Await SubmitOrder(False, True, False, False)
            If LastOrderIdSubmitted = 0 Then Throw New Exception("The refund was saved, but not the refunded order.")

            'Save the refund record
            If Not Await HttpClient.UpdateRefundOrderId(refundId, LastOrderIdSubmitted) Then Throw New Exception("The refund was not linked to order #" & LastOrderIdSubmitted & ".")

            'Make Payout in cash drawer
            Dim vendorId As Integer
            vendorId = Await HttpClient.RefundPayoutVendorId()
            Dim reasonId As Integer
            reasonId = Await HttpClient.RefundPayoutReasonId()

            'Save the payout in cash drawer

            Dim payout As New PaidOutTransaction
            payout.PaidOutVendorId = vendorId
            payout.PaidOutReasonId = reasonId
            payout.PaidOutAmount = refundAmount
            payout.TerminalId = MiscUtilities.GetPosStationId()
            payout.TimeDateStamp = Now
            payout.Notes = TT_REFUND & " " & TT_ORDER & " " & LastOrderIdSubmitted
            payout.CashDrawerId = 1
            payout.UserId = CurrentUser.UserId
            payout.Void = False
            payout.DrawerReset = False
            payout.Archived = False
            payout.DrawerResetId = 0
            payout.IsSynced = False

            'This will insert using the stored procedure but update the ID on the ticket payment record.
            If Await HttpClient.AddPayout(payout) = 0 Then Throw New Exception("The payout of the refund of order #" & LastOrderIdSubmitted & " was not saved.")

            'Void the original ticket from payout 
            If Not Await HttpClient.RefundVoidOrder(LastOrderIdSubmitted, refundId, CurrentUser.UserId) Then Throw New Exception("Order #" & LastOrderIdSubmitted & " was not voided.")

            'Return to inventory
            If returnToInventory Then
                Await HttpClient.ReturnToInventory(LastOrderIdSubmitted)
            End If
            'print receipt
            If printReceipt Then
                Await PrintCustomerReceipt(LastOrderIdSubmitted, False, False, False, False, False, "", False)

            End If

            'All we need to do here is open the cash drawer. The refund is saved as all we did was create a payout under another title
            Await OpenCashDrawer()


            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                                   .Title = "Refund Saved",
                                                   .Message = "The cash drawer is open",
                                                   .MessageType = NotificationMessageType.Success
                                                   })
            MiscUtilities.ExternalTriggerCustomerReceipt(LastOrderIdSubmitted)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Each step saves on its own, so what was saved before the failed step stays; the user
            ' is told where the refund stopped, and the cash drawer stays shut.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                                   .Title = "Refund Not Completed",
                                                   .Message = ex.Message,
                                                   .MessageType = NotificationMessageType.Error
                                                   })
        End Try
    End Function

End Class
End Namespace
