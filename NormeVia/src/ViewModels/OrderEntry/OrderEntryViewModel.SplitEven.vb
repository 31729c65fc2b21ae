' Splits the last submitted order evenly into SplitEvenOrderCount orders through a server call. A
' progress notification is shown first, then a success snackbar, and the view returns to the root
' page. After that, a customer receipt is inserted if printing is enabled, and a receipt record is
' saved through the data service. A local flag tells a failed split apart from a failure in those
' later receipt steps.
Imports System.Threading.Tasks
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers.ErrorLog
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities

Namespace ViewModels.OrderEntry
Partial Class OrderEntryViewModel : Inherits BaseViewModel


    Private Async Function SplitEven() As Task
        Dim splitDone As Boolean = False
        Try
            Dim snackbar As New NotificationMessageInfo With {.Message = "Split even in progress...", .MessageType = NotificationMessageType.Progress, .Title = TT_SPLITEVEN}
            WeakReferenceMessenger.Default.Send(snackbar)
            ' Everything after this call runs only if the split returns without throwing.
            Await HttpClient.SplitEven(LastOrderIdSubmitted, SplitEvenOrderCount, CurrentUser.UserId)
            splitDone = True
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = $"{TT_SPLIT} {TT_ORDER} {TT_STATUS}: {TT_OK}", .TextColor = "white", .BackgroundColor = "darkgreen"})
            WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage)
            ' This runs after navigation back to the root page and uses the tablet's receipt
            ' printer id, converted to Integer.
            If PrintReceiptButtonValue = True Then
                Await HttpClient.InsertCustomerReceipt(LastOrderIdSubmitted, CInt(MiscUtilities.GetTabletReceiptPrinterId()))
            End If
            ' This runs whether or not a customer receipt was printed.
            Await Dataservice.SaveSevenShiftsReceipt(LastOrderIdSubmitted, VatTax)

        Catch ex As Exception
            ' Errors are logged; a failed split is reported to the user, while a failure after the
            ' split comes after the success message has already been sent.
            WriteErrorLog(ex)
            If Not splitDone Then
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = $"{TT_SPLIT} {TT_ORDER} {TT_STATUS}: {ex.Message}", .TextColor = "white", .BackgroundColor = "darkred"})
            End If
        End Try
    End Function
End Class
End Namespace
