' Handles the customer account part of the settle screen: picking an account to view its customer
' details, and the number pad used to charge an order to an account. Digit presses go into the
' amount or gratuity text, depending on CustomerAccountTransactionMode. The clear buttons empty a
' field and switch the mode to it, so the next digits land there. Every press that gets past the
' print button ends by recalculating the total through CustomerAccountTransactionSetTotalAmount.
' OK checks the amount and the account's remaining limit before handing off to
' CustomerAccountTransactionProcess.
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

        ''' <summary>
        ''' Looks up the account in the filtered list, then resets the shared customer info before
        ''' setting its order type and loading the account's default customer details, so fields
        ''' from an earlier customer are not kept. An id not in the list gives Nothing, and reading
        ''' DefaultCustomerDetailsId then throws into the Catch.
        ''' </summary>
        Private Async Function CustomerAccountDetailsClicked(ByVal customerAccountId As Integer) As System.Threading.Tasks.Task
            Try
                SelectedCustomerAccount = CustomerAccountsListFiltered.Where(Function(c) c.CustomerAccountId = customerAccountId).FirstOrDefault
                ServiceReferences.CustomerInfoRef().ResetFields()
                ServiceReferences.CustomerInfoRef().SetOrderTypeId(PosExtensions.ButtonId.CustomerAccount, True)
                Await ServiceReferences.CustomerInfoRef().LoadCustomer(SelectedCustomerAccount.DefaultCustomerDetailsId, True)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function


        ''' <summary>
        ''' Handles the number pad for a customer account charge: OK, clear, print slip, and digit
        ''' entry into the active field.
        ''' </summary>
        Public Async Function CustomerAccountTransactionNumberPadButtonClicked(buttonId As Integer, Optional isConfirmed As Boolean = False) As System.Threading.Tasks.Task

            Try
                ' Both errors are hidden on every press, so they only show for the press that
                ' caused them.
                CustomerAccountTransactionAmountErrorVisible = False
                CustomerAccountTransactionTotalErrorVisible = False

                ' On OK, the amount must be numeric and the total with gratuity must fit the
                ' account's remaining limit. Otherwise the amount field is reselected, the error
                ' is shown and nothing is charged.
                If buttonId = eNumberPadButtons.ACC_OK Then
                    If Not IsNumeric(CustomerAccountTransactionAmountText) Then
                        CustomerAccountTransactionSetActiveElement(eSettleScreenCustomerAccountTransactionMode.SelectTotalOrAmount)
                        CustomerAccountTransactionAmountErrorVisible = True
                        CustomerAccountTransactionSetTotalAmount()
                        Return
                    End If
                    ' CDbl throws if the total text is not numeric, and the Catch logs it without
                    ' charging. For example, remaining 100.00 and a total of 120.00 shows the
                    ' total error.
                    If CDbl(CustomerAccountTransactionTotalWithGratuityText) > SelectedCustomerAccount.RemainingAmount Then
                        CustomerAccountTransactionSetActiveElement(eSettleScreenCustomerAccountTransactionMode.SelectTotalOrAmount)
                        CustomerAccountTransactionTotalErrorVisible = True
                        CustomerAccountTransactionSetTotalAmount()
                        Return
                    End If
                    ' Runs only after both checks pass.
                    Await CustomerAccountTransactionProcess()
                End If


                ' ACC_Tips_Clear has no case below, so it only recalculates the total and
                ' backgrounds.
                If buttonId = eNumberPadButtons.ACC_Clear Or buttonId = eNumberPadButtons.ACC_Gratuity_Clear Or buttonId = eNumberPadButtons.ACC_Tips_Clear Then
                    Select Case buttonId
                        Case eNumberPadButtons.ACC_Clear
                            ' The mode is switched along with the clear, so the next digit goes
                            ' into the field just emptied.
                            CustomerAccountTransactionMode = eSettleScreenCustomerAccountTransactionMode.SelectTotalOrAmount
                            CustomerAccountTransactionAmountText = String.Empty

                        Case eNumberPadButtons.ACC_Gratuity_Clear
                            CustomerAccountTransactionMode = eSettleScreenCustomerAccountTransactionMode.SetGratuity
                            CustomerAccountTransactionGratuityText = String.Empty
                    End Select
                    ' Totals are refreshed before the backgrounds. The Return keeps a clear
                    ' button's id from reaching the digit entry below.
                    CustomerAccountTransactionSetTotalAmount()
                    CustomerAccountTransactionSetTextBackground()
                    Return
                End If


                ' Sends the order id and account name in a message, which is handled elsewhere,
                ' and leaves the entry fields and totals unchanged.
                If buttonId = eNumberPadButtons.ACC_Print_Signature_Slip Then
                    WeakReferenceMessenger.Default.Send(Of PrintCustomerAccountSignatureSlipMessage)(New PrintCustomerAccountSignatureSlipMessage With {.OrderId = CurrentOrder.OrderId.GetValueOrDefault, .CustomerAccountName = SelectedCustomerAccount.CustomerNameText})
                    Return
                End If


                ' Any button not handled above is entered as a digit into the field chosen by the
                ' mode. In any other mode the digit is dropped, but the total is still
                ' recalculated.
                Select Case CustomerAccountTransactionMode
                    Case eSettleScreenCustomerAccountTransactionMode.SelectTotalOrAmount
                        Dim NewInput As String = String.Empty
                        ' Input stops growing at _numberPadInputLimit characters. Further digits
                        ' are ignored.
                        If Len(CustomerAccountTransactionAmountText) < _numberPadInputLimit Then
                            NewInput = CustomerAccountTransactionAmountText & buttonId.ToString
                            ' buttonId + 48 is the character code of the digit. For example, 7
                            ' gives 55, which is "7".
                            CustomerAccountTransactionAmountText = _settleScreenClasses.CurrencyField(NewInput, buttonId + 48, True)
                        End If
                    ' The gratuity uses the same length limit and currency formatting as the
                    ' amount.
                    Case eSettleScreenCustomerAccountTransactionMode.SetGratuity
                        Dim NewInput As String = String.Empty
                        If Len(CustomerAccountTransactionGratuityText) < _numberPadInputLimit Then
                            NewInput = CustomerAccountTransactionGratuityText & buttonId.ToString
                            CustomerAccountTransactionGratuityText = _settleScreenClasses.CurrencyField(NewInput, buttonId + 48, True)
                        End If
                End Select
                CustomerAccountTransactionSetTotalAmount()

            Catch ex As Exception
                ' Failures here are only logged. No notification is sent to the user.
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function


    End Class
End Namespace
