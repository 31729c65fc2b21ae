' Lets the cashier pay with a customer account. An account is picked from the filtered list, by a
' tap or a scanned card barcode, and the screen switches from the account list to the transaction
' entry. Picking fills the amount with the order's balance due, zeroes the gratuity, computes the
' total and makes gratuity the active field. It then fills the payment details panel with the
' account's name, id, limit, balance and available amount. The selected account is shared state
' that the details panel reads.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports Xamarin.Essentials
Imports Xamarin.Forms
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel

#Region "Methods"
        ''' <summary>
        ''' clicking on an account selects it and switches to the customer account transaction entry
        ''' </summary>
        ''' <param name="customerAccountId"></param>
        Private Sub CustomerAccountSelectedClicked(ByVal customerAccountId As Integer)
            Try
                'selected a Customer across our collection
                SelectedCustomerAccount = CustomerAccountsListFiltered.Where(Function(c) c.CustomerAccountId = customerAccountId).FirstOrDefault
                'set default amount,gratuity and total values 
                CustomerAccountTransactionAmountText = FormatNumber(CurrentOrder.BalanceDue)
                CustomerAccountTransactionGratuityText = FormatNumber(0)
                ' Runs after both texts are set because it sums them; with a balance due of 30,
                ' the total reads 30 in currency format.
                CustomerAccountTransactionSetTotalAmount()
                ' Gratuity, not the prefilled amount, is the field highlighted as active.
                CustomerAccountTransactionSetActiveElement(Enums.eSettleScreenCustomerAccountTransactionMode.Gratuity)
                'update paymentDetails to CustomerAccount Details
                CustomerAccountShowInfo()
                CustomerAccountsVisible = False
                CustomerAccountTransactionVisible = True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomerAccountSelectedClicked")
            End Try

        End Sub

        Private Sub CustomerAccountShowInfo()
            Try
                Dim status As String = String.Empty
                'dark theme background
                PaymentDetailsBackground = Dataservice.AppTheme.AppThemeDark
                'show payment details
                AccountSummaryVisible = True
                'set paymentDetails Header as CUSTOMERACCOUNTSTATUS
                status = TT_CUSTOMERACCOUNTSTATUS
                PaymentDetailsHeaderText = status
                PaymentDetailsRow1HeaderText = TT_CUSTOMER
                'Remove the compulsory blank space
                PaymentDetailsRow1DetailsText = Trim(SelectedCustomerAccount.CustomerNameText)
                'select customerAccountId as PaymentDetails Row2Header from entity
                PaymentDetailsRow2HeaderText = TT_ACCOUNTID
                PaymentDetailsRow2DetailsText = SelectedCustomerAccount.CustomerAccountId.ToString
                'Set the customer account limit
                PaymentDetailsRow3HeaderText = TT_LIMIT
                PaymentDetailsRow3DetailsText = FormatCurrency(SelectedCustomerAccount.MaximumValue)
                PaymentDetailsRow4HeaderText = TT_BALANCEDUE
                PaymentDetailsRow4DetailsText = FormatCurrency(SelectedCustomerAccount.BalanceDue)
                PaymentDetailsRow5HeaderText = TT_AVAILABLE
                PaymentDetailsRow5DetailsText = FormatCurrency(SelectedCustomerAccount.RemainingAmount)
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomerAccountShowInfo")
            End Try
        End Sub

        Private Sub CustomerAccountTransactionSetTextBackground()
            Try
                CustomerAccountTransactionAmountBackground = If(_CustomerAccountTransactionMode = Enums.eSettleScreenCustomerAccountTransactionMode.Amount, "Yellow", "White")
                CustomerAccountTransactionGratuityBackground = If(_CustomerAccountTransactionMode = Enums.eSettleScreenCustomerAccountTransactionMode.Gratuity, "Yellow", "White")
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomerAccountTransactionSetTextBackground")
            End Try
        End Sub

        ''' <summary>
        ''' Each field counts only when numeric and otherwise as 0: an amount of 12.50 with a
        ''' gratuity of 2 gives 14.50 in currency format. A sum of zero or below leaves the total
        ''' blank instead of showing zero.
        ''' </summary>
        Private Sub CustomerAccountTransactionSetTotalAmount()
            Try
                Dim total As Double = 0
                If IsNumeric(CustomerAccountTransactionGratuityText) Then
                    total += CustomerAccountTransactionGratuityText
                End If
                If IsNumeric(CustomerAccountTransactionAmountText) Then
                    total += CustomerAccountTransactionAmountText
                End If
                If total > 0 Then
                    CustomerAccountTransactionTotalWithGratuityText = FormatCurrency(total)
                Else
                    CustomerAccountTransactionTotalWithGratuityText = String.Empty
                End If
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomerAccountTransactionSetTotalAmount")
            End Try
        End Sub

        Public Sub CustomerAccountTransactionSetActiveElement(ByVal mode As Enums.eSettleScreenCustomerAccountTransactionMode)
            Try
                ' Stores the mode before repainting because the repaint reads it.
                _CustomerAccountTransactionMode = mode
                CustomerAccountTransactionSetTextBackground()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomerAccountTransactionSetActiveElement")
            End Try
        End Sub

        ''' <summary>
        ''' A scanned account card: the account of the loaded list whose card barcode it is (the
        ''' scanner's terminator left out) is selected, as a tap on it in the list selects it. An
        ''' unknown barcode changes nothing.
        ''' </summary>
        Public Sub GetCustomerAccountByBarcode(ByVal barcode As String)
            Try
                ' Removing the terminator first lets a scan and a stored barcode compare equal.
                barcode = Microsoft.VisualBasic.Strings.Replace(barcode, wedgeScannerTerminator, "")
                ' The empty test keeps a blank scan from matching accounts whose card barcode is
                ' also blank.
                Dim found = CustomerAccountsListAll.Where(Function(c) barcode <> "" AndAlso c.CardBarcode = barcode).ToList()
                If found.Count = 0 Then Exit Sub
                ' The matches replace the filtered list so that the selection, which searches that
                ' list, finds the account. With duplicates, the first match is used.
                CustomerAccountsListFiltered = found
                CustomerAccountSelectedClicked(found(0).CustomerAccountId)
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetCustomerAccountByBarcode")
            End Try
        End Sub
#End Region

    End Class


End Namespace
