' Settles the last submitted order as a manually keyed credit card payment from the tablet. A
' non-positive total is rejected, then the order is submitted, the entered total is split into
' gratuity and subtotal, and a processing fee is worked out from a percentage setting. The order
' ticket is loaded and a transaction is saved against it, after which the auth code is attached to
' that transaction. Results go to the screen as snackbar messages on the weak reference messenger,
' and any exception is logged and shown rather than rethrown.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports LormeTia.StandardMessages
Imports SettingsHelpers.ErrorLog
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel : Inherits BaseViewModel


    Private Async Function ManualCreditTransactionProcess() As Task
        Try
            ' A zero or negative total stops here, before anything is submitted or saved.
            If ManualCreditTotal <= 0 Then

                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = TT_ENTERTHEAMOUNT, .TextColor = "white", .BackgroundColor = "red"})
                Exit Function
            End If
            ' If submitting throws, the catch reports it and no transaction is saved.
            Await SubmitOrder(False, False, False, False)
            Dim CardNumber As Integer = 0
            Dim GratTotal As Double = 0.0
            Dim SubTotal As Double = 0.0
            
            ' A non-numeric auth code is stored as zero; a numeric one too large for Integer
            ' throws on conversion and is reported by the catch.
            If IsNumeric(ManualCreditAuthCode) Then
                CardNumber = ManualCreditAuthCode
            Else
                CardNumber = 0
            End If
            If IsNumeric(ManualCreditGratuity) Then
                GratTotal = ManualCreditGratuity
            Else
                GratTotal = 0.0
            End If
            ' Example: a total of 50 with a gratuity of 5 gives a subtotal of 45.
            SubTotal = ManualCreditTotal - GratTotal
            Dim creditCardFee As Double = Await GetNumericSetting("CreditCardProcessingFees")
            ' The setting is a percentage of the subtotal, gratuity excluded: a setting of 3 on a
            ' subtotal of 45 gives 3 * 0.01 * 45 = 1.35.
            Dim CreditCardFees = creditCardFee * 0.01 * SubTotal
            Dim OrderTicket As Ticket = Await HttpClient.LoadOrderToSettle(LastOrderIdSubmitted, VatTax)
            Dim TransStats = Await HttpClient.SaveTransaction(18, SubTotal, SubTotal, ManualCreditCardType, GratTotal, OrderTicket, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0.0, CreditCardFees)
            ' The customer receipt is triggered only when the save reports the order as settled,
            ' but the auth code below is saved either way.
            If TransStats.IsSettled = True Then
                MiscUtilities.ExternalTriggerCustomerReceipt(LastOrderIdSubmitted)
            End If
            Await HttpClient.TransactionSaveExtAuthCode(CardNumber, TransStats.TransactionId)
            PoleDisplayOutput("CREDIT CARD", FormatCurrency(ManualCreditTotal), False)
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = $"{TT_SETTLEORDER} {TT_STATUS}: OK", .TextColor = "white", .BackgroundColor = "darkgreen"})
            WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage)

        Catch ex As Exception
            WriteErrorLog(ex)
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = $"{TT_SETTLEORDER} {TT_STATUS}: {ex.Message}", .TextColor = "white", .BackgroundColor = "red"})
        End Try
    End Function


End Class
End Namespace
