' Prepares the manager screen for adding a gratuity to an existing transaction. It opens the
' manager view, selects the add-gratuity function and the given transaction, then handles the
' Datacap methods. For those it seeds a fresh request, and for a zero-auth bar tab it pre-enters
' the tab total and relabels the confirmation texts as a settle.
Imports LormeTia
Imports PosExtensions
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Public Async Function LoadAddGratuityTransaction(userId As Integer, transactionId As Integer, isBarTab As Boolean, reloadOrdersList As Boolean, Optional isZeroAuthSale As Boolean = False) As Task
        Try
            LoadManager(0)
            Await MainButtonClicked(500)
            ManagerFunction = eManagerFunction.AddGratuity
            GetCurrentTransactionsList()
            Await TransactionSelected(transactionId)
            If CreditCardHelpers.ccMethod = CreditCardHelpers.tCCProcessingMethod.DCDirect Or CreditCardHelpers.ccMethod = CreditCardHelpers.tCCProcessingMethod.DatacapWebservice Then
                ' A new request replaces any earlier one, so bar tab, reload and zero-auth flags
                ' from a previous transaction do not carry over; for other processing methods the
                ' existing request is left as it was.
                Me.DataCapRequest = New DatacapRequest With {.IsBarTab = isBarTab, .ReloadOrdersList = reloadOrdersList, .IsZeroAuthSale = isZeroAuthSale}
                If isZeroAuthSale Then
                    ChargeAmountNumberPadText = ActiveCreditCardTransaction.BarTabOrderTotal.ToString
                    ' The bar tab total is put into the pad text before the pad handler runs, so
                    ' the handler sees the total as the entered amount.
                    ChargeAmountNumberPadClicked(100)
                    Me.IDEntryConfirmationTopHeaderText = "SETTLE BAR TAB"
                    Me.IDEntryConfirmationCenterText = "SETTLE BAR TAB"
                    Me.ConfirmationProcessButtonText = "SETTLE BAR TAB"
                End If
                If CreditCardHelpers.ccMethod = CreditCardHelpers.tCCProcessingMethod.DatacapWebservice Then
                    ' Only the web service method shows the ID entry confirmation here; Datacap
                    ' Direct gets the new request but no confirmation panel.
                    Me.IDEntryConfirmationVisible = True
                End If
                ' The pad text is cleared for both Datacap methods after any zero-auth pre-entry,
                ' so it starts empty; for other methods it is left untouched.
                ChargeAmountNumberPadText = String.Empty
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class

End Namespace
