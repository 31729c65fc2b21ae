' Merges every order the user ticked in CombineOrdersList into the current order by rewriting
' database rows with raw SQL, one selected order at a time. Each source ticket loses its bar-tab
' link, its discounts, payments and card transactions move to the current order, and it is kept as
' a voided, combined record. The current order is then saved, and the source detail rows are
' pointed at the id that save returns. A success snackbar, navigation back to the root page, an
' optional receipt and a SevenShifts receipt follow.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Utilities

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel : Inherits BaseViewModel
#Region "Combine Order"
    Private Async Function CombineOrders() As Task
        Try
            Dim sqlCmd As String = ""
            ' A null CombineIsSelected counts as not selected; with nothing selected the method
            ' does nothing at all.
            If CombineOrdersList.Where(Function(x) x.CombineIsSelected.GetValueOrDefault()).Count > 0 Then

                Dim newOrderId As Integer
                For Each o In CombineOrdersList
                    If o.CombineIsSelected.GetValueOrDefault() = True Then
                        sqlCmd = "Delete From TicketDetails Where ItemTypeId = 10 And TicketId =" & o.OrderId
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = "Update CreditCardTransactions Set BarTabId = 0 Where TicketId =" & o.OrderId
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = "Delete From BarTabs Where TicketId = " & o.OrderId
                        Await Dataservice.SqlExecute(sqlCmd)

                        ' Only tickets still attached to a bar tab (BarTabId not 0) get order type
                        ' 2; others keep their type.
                        sqlCmd = $"Update Tickets Set OrderTypeId = 2, BarTabId = 0, CombineUserId = {CurrentUser.UserId} Where BarTabId <> 0 And TicketId = {o.OrderId}"
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = $"Update DiscountsLog Set TicketId = {CurrentOrderInfo.OrderId} Where TicketId = {o.OrderId}"
                        Await Dataservice.SqlExecute(sqlCmd)

                        ' The source ticket is not deleted; it stays as a void row whose
                        ' NewTicketId points at the current order.
                        sqlCmd = $"Update Tickets Set Combined = 1, Void = 1, VoidReasonId =  10, VoidUserId = {CurrentUser.UserId}, combineUserId = {CurrentUser.UserId}, NewTicketId = {CurrentOrderInfo.OrderId} Where TicketId = {o.OrderId}"
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = "Delete From DiscountsLog Where TicketId = " & o.OrderId
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = $"Update Transactions Set TicketId = {CurrentOrderInfo.OrderId} Where TicketId = {o.OrderId}"
                        Await Dataservice.SqlExecute(sqlCmd)

                        sqlCmd = $"Update CreditCardTransactions Set TicketId = {CurrentOrderInfo.OrderId} Where TicketId = {o.OrderId}"
                        Await Dataservice.SqlExecute(sqlCmd)

                    End If
                Next

                CurrentOrderInfo.CombineUserId = CurrentUser.UserId
                ' The id SaveOrder returns is kept in LastOrderIdSubmitted and used by every later
                ' step, including the detail move and both receipts.
                newOrderId = Await SaveOrder(_CurrentOrderInfo, GuestCheckList)
                LastOrderIdSubmitted = newOrderId

                For Each o In CombineOrdersList
                    If o.CombineIsSelected.GetValueOrDefault() = True Then
                        ' Details move only after the save, so they land on the id returned by
                        ' SaveOrder.
                        Await Dataservice.SqlExecute("Update TicketDetails Set TicketId = " & LastOrderIdSubmitted & " Where TicketId = " & o.OrderId)
                    End If
                Next
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {
                                                .Text = $"{TT_ORDER} {TT_COMBINE} {TT_STATUS}: {TT_OK}",
                                                .TextColor = "white",
                                                .BackgroundColor = "darkgreen"})

                WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage())

                ' A customer receipt is queued only when the print toggle is on.
                If PrintReceiptButtonValue = True Then
                    Await HttpClient.InsertCustomerReceipt(LastOrderIdSubmitted, CInt(MiscUtilities.GetTabletReceiptPrinterId()))
                End If

                Await Dataservice.SaveSevenShiftsReceipt(LastOrderIdSubmitted, VatTax)

            End If

        Catch ex As Exception
            ' Errors are logged and swallowed, so callers always see normal completion, and
            ' nothing in this method undoes statements that already ran.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


#End Region

End Class
End Namespace
