' Settles a cheque payment on the current order by parsing the entered tip, total and cheque
' number, showing the tendered amount and any change due, then saving a transaction whose applied
' amount is capped at the balance due. After the save it may trigger a customer receipt, runs
' receipt and cash-drawer handling, reloads the order and broadcasts a message so order lists
' refresh. Any exception is logged and swallowed.
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel


        Private Async Function ChequeTransactionProcess() As System.Threading.Tasks.Task
            Try
                Dim GratuityDbl As Double = 0
                Dim AmountTenderedDbl As Double = 0
                Dim ChequeAmountDbl As Double = 0
                Dim OrderAmountDbl As Double = 0
                Dim ChequeNumberInt As Integer = 0

                If IsNumeric(ChequeGratuityText) Then
                    GratuityDbl = CDbl(ChequeGratuityText)
                Else
                    GratuityDbl = 0
                End If
                ' ChequeTotalText is not checked with IsNumeric, so non-numeric text throws here
                ' and the Catch skips the save. For example, a total of 50 and a tip of 5 gives a
                ' cheque amount of 45.
                ChequeAmountDbl = CDbl(ChequeTotalText) - GratuityDbl

                ' Adding the tip back makes this equal the entered total, 50 in the example, which
                ' is sent as the tendered amount.
                OrderAmountDbl = GratuityDbl + ChequeAmountDbl

                ' A blank or non-numeric cheque number is saved as 0.
                If IsNumeric(ChequeNumberText) Then
                    ChequeNumberInt = CInt(ChequeNumberText)
                End If

                AmountTenderedCompleteText = "CHECK AMOUNT " & FormatCurrency(OrderAmountDbl).ToString
                _AmountTenderedText = FormatCurrency(OrderAmountDbl)
                AmountTenderedCompleteText = TT_AMOUNTTENDERED & " " & _AmountTenderedText.ToString

                ' Change is measured on the cheque amount, tip excluded, against the balance due.
                If ChequeAmountDbl - CurrentOrder.BalanceDue > 0 Then
                    ChangeDueCompleteText = TT_CHANGEDUE & " " & FormatCurrency(ChequeAmountDbl - CurrentOrder.BalanceDue).ToString
                    ChangeDueBackground = "Red"
                Else
                    ChangeDueCompleteText = TT_NOCHANGEDUE
                    ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString
                End If

                Dim saveAmt As Double = 0
                ' With a balance of 40 and a cheque amount of 45, 40 is applied while 50 tendered
                ' and the 5 tip are passed separately.
                If ChequeAmountDbl > CurrentOrder.BalanceDue Then
                    saveAmt = CurrentOrder.BalanceDue
                Else
                    saveAmt = ChequeAmountDbl
                End If

                Dim RetStatus As LormeTia.TransactionStatus = Await HttpClient.SaveTransaction(SelectedTransactionType.TransactionTypeId, saveAmt, OrderAmountDbl, ChequeNumberInt, GratuityDbl, CurrentOrder,
                                                                                               CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0, 0)

                ' The customer receipt is requested only when the save reports the order fully
                ' settled.
                If RetStatus.IsSettled Then
                    Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
                End If

                Await ReceiptCashDrawerThirdParty()

                ' The reload refreshes CurrentOrder with the post-save balance.
                Await LoadOrder(CurrentOrder.OrderId, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)
                WeakReferenceMessenger.Default.Send(Of GetOrdersMessage)(New GetOrdersMessage)

                FinishUpVisible = True
                PoleDisplayOutput($"CHEQUE {IDEnteredText.ToString}", FormatCurrency(ChequeAmountDbl), False)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
