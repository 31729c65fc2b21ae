' Submits a split-by-item. It announces progress, hides order entry, deletes the current order's
' stored detail lines, builds one payload each for the current order and the four split orders
' from their guest-check lists, and sends all five in one request. The order ids that come back
' drive receipt printing and shift receipt saving. Any exception is logged and the remaining steps
' are skipped.
Imports WelsanexLogging
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports Microsoft.AppCenter.Analytics
Imports SettingsHelpers
Imports Microsoft.AppCenter.Crashes
Imports PosExtensions


Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Private Async Function SplitByItem() As Task
        Try
            Dim message As New NotificationMessageInfo With {.Message = "Split by item in progress...", .MessageType = NotificationMessageType.Information,
                    .Title = TT_SPLITBYITEM}
            WeakReferenceMessenger.Default.Send(message)
            Ioc.Default.GetRequiredService(Of MainWindowViewModel).OrderEntryVisible = False
            Await Dataservice.SqlExecute("Delete From TicketDetails Where TicketId = " & CurrentOrderInfo.OrderId)

            Dim splitByItemInfo As New SplitByItemDTO()

            ' SaveOrderDTO returns Nothing on failure, so any of the five payloads may be sent as
            ' Nothing.
            splitByItemInfo.CurrentOrderInfo = Await SaveOrderDTO(CurrentOrderInfo, GuestCheckList)
            splitByItemInfo.SplitByItem2OrderInfo = Await SaveOrderDTO(SplitByItem2OrderInfo, GuestCheckList2)
            splitByItemInfo.SplitByItem3OrderInfo = Await SaveOrderDTO(SplitByItem3OrderInfo, GuestCheckList3)
            splitByItemInfo.SplitByItem4OrderInfo = Await SaveOrderDTO(SplitByItem4OrderInfo, GuestCheckList4)
            splitByItemInfo.SplitByItem5OrderInfo = Await SaveOrderDTO(SplitByItem5OrderInfo, GuestCheckList5)

            Dim allOrderIds = Await HttpClient.SplitByItem(splitByItemInfo)

            For Each id As Integer In allOrderIds
                ' After the loop LastOrderIdSubmitted holds the last id returned, and each id's
                ' receipt is printed only while PrintReceiptButtonValue is True.
                LastOrderIdSubmitted = id
                If PrintReceiptButtonValue Then Await PrintCustomerReceipt(LastOrderIdSubmitted, False, False, False, False, False, "", False)
            Next

            Await Dataservice.SaveSevenShiftsReceipt(CurrentOrderInfo.OrderId.GetValueOrDefault(), VatTax)
            For Each id As Integer In allOrderIds
                Await Dataservice.SaveSevenShiftsReceipt(id, VatTax)
            Next

            HideOrderEntry()
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
