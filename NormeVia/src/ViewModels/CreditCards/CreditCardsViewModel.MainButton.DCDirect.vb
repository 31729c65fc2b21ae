' Routes each button press on the credit card screen to an action for the direct Datacap
' processing path. Sale buttons fill the shared DataCapRequest (swipe flag, tran type, tran code)
' and then await ProcessDCDirect. Manager buttons set ManagerFunction and the ID entry prompt
' texts, then show a transaction list, a number pad or a confirmation panel. A later click with id
' 402 dispatches on that stored ManagerFunction to the routine that does the work, so a manager
' button must come before 402. Filter, bar tab preset and signature slip type buttons only record
' a choice.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.OrderEntry
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions.CreditCardHelpers
Imports PosExtensions

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ' Main buttons using DcDirect as processor (for Datacap Direct)
    Public Async Function MainButtonClickedDCDirect(buttonId As Integer) As Task

        ' The whole dispatch is in one Try, so an exception in any branch, including the awaited
        ' processor calls, is written to the error log and not rethrown, and the caller's task
        ' still completes normally.
        Try

            ' Cleared on every click so the device download message set by 515 does not stay on a
            ' later confirmation panel.
            IDEntryConfirmationMessageText = String.Empty

            Select Case buttonId

                ' Reloads the order by passing every field of the stored load parameters through
                ' unchanged.
                Case -1 'A preset bar tab button was clicked
                    Dim params = originalLoadOrderParameters
                    Await LoadOrder(params.OrderId, params.CurrentUserId, params.CashDrawerId, params.QuickServe,
                                    params.PaymentMethod, params.AutoSettle, params.StayOnOrderEntryScreen, params.IsBarTab,
                                    params.IsBarTabPreAuthFromOrderEntryScreen)
                    ' Only the local reference is cleared; originalLoadOrderParameters keeps its
                    ' object, so a later -1 click can reload again.
                    params = Nothing
                    HideAllScreens()
                    SelectedRegularButtonId = -1

                Case 0 'swipe transaction

                    HideAllScreens()
                    CardSwipeVisible = True
                    SelectedRegularButtonId = 0

                    With DataCapRequest
                        .IsSwiped = True
                        .TranType = "Credit"
                        ' PreAuth when the processing method is DCDirectPreAuth, otherwise Sale.
                        .TranCode = If(CCProcessingMethod() = CCTransMethod.DCDirectPreAuth, "PreAuth", "Sale")
                        ' A bar tab always ends as PreAuth. For example, with a non-preauth method
                        ' on a bar tab, the line above sets Sale and this block overwrites it with
                        ' PreAuth.
                        If .IsBarTab Then
                            .TranCode = "PreAuth"
                        End If
                    End With

                    ' ProcessDCDirect is called with no arguments, so the request fields above
                    ' must be set before this await.
                    Await ProcessDCDirect()

                ' Debit always goes as a Sale, with no preauth or bar tab override, and the button
                ' is marked selected only after the processor call returns.
                Case 1 'debit transaction swipe

                    HideAllScreens()
                    With DataCapRequest
                        .IsSwiped = True
                        .TranType = "Debit"
                        .TranCode = "Sale"
                    End With
                    CardSwipeVisible = True
                    Await ProcessDCDirect()
                    SelectedRegularButtonId = 1

                Case 2 'manual transaction 

                    HideAllScreens()
                    ' Manual entry uses the voice auth number pad; setting VoiceAuth here makes a
                    ' later 402 click run VoiceAuthTransaction.
                    ManagerFunction = eManagerFunction.VoiceAuth
                    VoiceAuthNumberPadText = String.Empty
                    VoiceAuthErrorVisible = False
                    VoiceAuthNumberPadVisible = True
                    SelectedRegularButtonId = 2

                Case 3

                    HideAllScreens()
                    SelectedRegularButtonId = 3

                Case 4 'No charge/no sale on the DC button

                    ' Refreshes the orders list and hides the credit card screen without touching
                    ' DataCapRequest, so nothing is charged.
                    ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(0)
                    ServiceReferences.MainWindowRef.CreditCardsVisible = False

                Case 200 ' Print DC transaction from the receipt DC button

                    ' A null OrderId on the current order becomes 0 through GetValueOrDefault.
                    Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault, False, False, False, False, False, "", True)

                Case 201 'Print a signature slip

                    ' Both start at 0; if ccMethod matches none of the three modules checked
                    ' below, PrintSignatureSlip is called with zeros.
                    Dim orderId, CCTransactionId As Integer
                    If ccMethod() = tCCProcessingMethod.EMVDcPreAuthModule Or ccMethod() = tCCProcessingMethod.DcDirectModule Then
                        orderId = DataCapRequest.InvoiceNo
                        CCTransactionId = DataCapRequest.NewCCTransactionId
                    ElseIf ccMethod() = tCCProcessingMethod.DataCapPreAuthWithRA Then
                        orderId = CredomaticTransaction.orderId
                        CCTransactionId = CredomaticTransaction.NewCCTransactionId
                    End If
                    Await PrintSignatureSlip(orderId, True, CCTransactionId)
                    'get the gratuity amount from the credit card capture screen and put it on the transaction

                Case 202
                    Await AddGratuityFromResponse()
                Case 204

                    'open the current order in the order entry screen
                    Await ServiceReferences.OrderEntryRef.StartOrder(0, CurrentOrder.OrderId, 0, 0, 0, 0, False, False, 0, 0)

                    ' StartOrder is awaited first, so the screens switch only after the order has
                    ' been opened.
                    ServiceReferences.MainWindowRef.OrderEntryVisible = True
                    ServiceReferences.MainWindowRef.CreditCardsVisible = False

                Case 300 'Swipe HH Fee

                    SelectedRegularButtonId = 300
                    HideAllScreens()
                    With DataCapRequest
                        ' Unlike the card swipe in case 0, the fee request is marked not swiped
                        ' and gets no bar tab override.
                        .IsSwiped = False
                        .TranType = "Credit"
                        .TranCode = If(CCProcessingMethod() = CCTransMethod.DCDirectPreAuth, "PreAuth", "Sale")
                    End With
                    Await ProcessDCDirect()

                Case 301 'Cancel the HH fee

                    ' Only hides the swipe panel and clears the selection; DataCapRequest keeps
                    ' the values that 300 set.
                    CardSwipeVisible = False
                    SelectedRegularButtonId = -1

                Case 400 'Add Gratuity

                    ' The amount typed here is the text that the AddGratuity branch of 402 later
                    ' checks.
                    ChargeAmountNumberPadText = String.Empty
                    ChargeAmountHeaderText = "ENTER THE CHARGE AMOUNT"
                    ChargeAmountNumberPadVisible = True

                Case 401 'Show the ID entry box for the transaction ID

                    IDEntryNumberPadText = String.Empty
                    HideAllScreens()
                    ' ManagerFunction is left as it is, so the next 402 click still runs whichever
                    ' function was chosen last.
                    GetCurrentTransactionsList()
                    TransactionsListVisible = True

                Case 402 'Transaction ID sub button click (for void, refund, void refund...

                    ' If ManagerFunction matches none of these cases, a 402 click does nothing.
                    Select Case ManagerFunction

                        Case eManagerFunction.AddGratuity 'process the add gratuity 

                            ' The amount is checked only when the method is not DCDirectPreAuth;
                            ' in preauth mode AddGratuityTransaction runs even with an empty pad.
                            ' OrElse keeps non-numeric text out of the comparison. For example,
                            ' "abc" and "0" both show the red message, while "5.50" passes.
                            If CreditCardHelpers.CCProcessingMethod() <> CCTransMethod.DCDirectPreAuth AndAlso (Not IsNumeric(ChargeAmountNumberPadText) OrElse ChargeAmountNumberPadText <= 0) Then
                                CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With
                                    {.BackgroundColor = "red", .TextColor = "white", .Text = "Enter a gratuity amount greater than zero"})
                            Else
                                Await AddGratuityTransaction()
                            End If

                        Case eManagerFunction.Void, eManagerFunction.VoidRefund, eManagerFunction.Reversal 'process the void transcation or void refund

                            ' All three functions share this routine, which takes no arguments, so
                            ' any difference between them comes from state such as
                            ' ManagerFunction.
                            Await ProcessVoidDCDirect()

                        Case eManagerFunction.Refund

                            ' Unlike gratuity, a refund needs an amount above zero under every
                            ' processing method, and AndAlso stops an empty or non-numeric pad
                            ' from reaching the comparison.
                            If IsNumeric(ChargeAmountNumberPadText) AndAlso ChargeAmountNumberPadText > 0 Then
                                Await RefundCreditCardTransaction()
                            Else
                                CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With
                                    {.BackgroundColor = "red", .TextColor = "white", .Text = "Enter a refund amount greater than zero"})
                            End If

                        Case eManagerFunction.VoiceAuth
                            ' Reached after manual entry (2) or voice auth (504) has set
                            ' ManagerFunction.
                            Await VoiceAuthTransaction()

                        Case eManagerFunction.Batch
                            Await ProcessBatchCloseDCDirect()

                        Case eManagerFunction.SignatureSlip

                            Await ProcessPrintSignatureSlip()

                        Case eManagerFunction.DownloadParameters

                            Await ProcessDownloadParametersDCDirect()

                    End Select

                Case 500 ' Process Add gratuity

                    HideAllScreens()
                    ' Each manager setup below sets ManagerFunction first, because that value
                    ' alone decides what the later 402 click runs. It then reloads the list,
                    ' clears the pad and sets the prompt texts.
                    ManagerFunction = eManagerFunction.AddGratuity
                    SelectedManagerButtonId = 500
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO ADD A GRATUITY OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = TT_ADDTIP
                    IDEntryConfirmationCenterText = TT_ADDTIP
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = TT_ADDTIP
                    ConfirmationProcessButtonText = "PROCESS ADD GRATUITY"
                    TransactionsListVisible = True

                Case 501 'process void

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.Void
                    SelectedManagerButtonId = 501
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO VOID OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = "CREDIT CARD VOID"
                    IDEntryConfirmationCenterText = "VOID"
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = "CREDIT CARD VOID"
                    ConfirmationProcessButtonText = "PROCESS VOID"
                    TransactionsListVisible = True

                Case 502 'process refund (credit)

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.Refund
                    SelectedManagerButtonId = 502
                    ' No transaction list is loaded here; the refund method chooser is shown
                    ' instead, and 509 loads the list.
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO REFUND OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = TT_REFUND
                    IDEntryConfirmationCenterText = TT_REFUND
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = TT_REFUND
                    ConfirmationProcessButtonText = "PROCESS REFUND"
                    RefundMethodVisible = True

                Case 503 'process cancel refund

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.VoidRefund
                    SelectedManagerButtonId = 503
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE REFUND TRANSACTION OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = "CREDIT CARD CANCEL REFUND"
                    IDEntryConfirmationCenterText = "CANCEL REFUND"
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = "CREDIT CARD CANCEL REFUND"
                    ConfirmationProcessButtonText = "CANCEL REFUND"
                    TransactionsListVisible = True

                Case 504 'voice auth

                    HideAllScreens()
                    ' A second press clears the selection but leaves ManagerFunction unchanged and
                    ' still calls ProcessVoiceAuthDCDirect.
                    If SelectedManagerButtonId = 504 Then
                        SelectedManagerButtonId = 0
                    Else
                        SelectedManagerButtonId = 504
                        ManagerFunction = eManagerFunction.VoiceAuth
                    End If
                    Await ProcessVoiceAuthDCDirect()

                Case 505 'batch settle

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.Batch
                    SelectedManagerButtonId = 505
                    IDEntryConfirmationTopHeaderText = "BATCH SETTLEMENT"
                    IDEntryConfirmationCenterText = "BATCH SETTLEMENT"
                    ConfirmationProcessButtonText = "SETTLE BATCH"
                    ' The confirmation panel is shown before the summary is awaited; settlement
                    ' itself runs only when 402 calls ProcessBatchCloseDCDirect.
                    IDEntryConfirmationVisible = True
                    Await ProcessBatchSummaryDCDirect()

                Case 506 'transaction log

                    HideAllScreens()
                    ' A second press of the log button only hides the screens and clears the
                    ' selection, closing the log.
                    If SelectedManagerButtonId = 506 Then
                        SelectedManagerButtonId = 0
                    Else
                        SelectedManagerButtonId = 506
                        LoadTransactionLog()
                        TransactionLogVisible = True
                    End If

                Case 507 'down load parameters

                    HideAllScreens()
                    ' Only marks the button selected; the parameter download is set up by 515 and
                    ' run by 402.
                    SelectedManagerButtonId = 507

                Case 508 'No charge/no sale on the DC manager button

                    HideAllScreens()
                    SelectedManagerButtonId = 508
                    ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(0)
                    ServiceReferences.MainWindowRef.CreditCardsVisible = False

                Case 509 ' Process refund simulating a void transaction (swipe a card)

                    ' ManagerFunction is left as set by 502, so the later 402 click still routes
                    ' to the refund. The transaction list is refreshed here.
                    refundMethod = eRefundMethod.CTroutD
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO REFUND OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = TT_REFUND
                    IDEntryConfirmationCenterText = TT_REFUND
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = TT_REFUND
                    ConfirmationProcessButtonText = "PROCESS REFUND"
                    TransactionsListVisible = True
                    ' Each refund method button (509, 510, 511) hides the chooser once a method is
                    ' picked.
                    RefundMethodVisible = False

                Case 510 'refund simulation of swipe card

                    ' Swipe and keyed refunds skip the list and ask for an amount, which the
                    ' refund branch of 402 requires to be above zero.
                    refundMethod = eRefundMethod.CardSwipe
                    ChargeAmountNumberPadText = String.Empty
                    ChargeAmountHeaderText = "ENTER THE REFUND AMOUNT"
                    ChargeAmountNumberPadVisible = True
                    RefundMethodVisible = False

                Case 511 'refund keyed

                    refundMethod = eRefundMethod.CardKeyed
                    ChargeAmountNumberPadText = String.Empty
                    ChargeAmountHeaderText = "ENTER THE REFUND AMOUNT"
                    ChargeAmountNumberPadVisible = True
                    RefundMethodVisible = False

                Case 512 'process reversal

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.Reversal
                    SelectedManagerButtonId = 512
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO REVERSE OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = "CREDIT CARD REVERSAL"
                    IDEntryConfirmationCenterText = "REVERSAL"
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = "CREDIT CARD REVERSAL"
                    ConfirmationProcessButtonText = "PROCESS REVERSAL"
                    TransactionsListVisible = True

                Case 513 'sign off function, going back to the menu after a transaction has been completed

                    ' Delegates to MainButtonClicked with 500 rather than to this method, then
                    ' shows the manager buttons in place of the sale buttons.
                    Await MainButtonClicked(500)
                    ManagerButtonsVisible = True
                    SaleButtonsVisible = False

                Case 514 'process the signature slip

                    HideAllScreens()
                    ManagerFunction = eManagerFunction.SignatureSlip
                    ' ByEntry is the default each time; buttons 901 to 903 can change it before
                    ' the slip is printed through 402.
                    SignatureSlipButtonSelection = eSignatureSlipType.ByEntry
                    SignatureSlipTypeButtonsVisible = True
                    SelectedManagerButtonId = 514
                    GetCurrentTransactionsList()
                    IDEntryNumberPadText = String.Empty
                    IDEntryMiddleText = "SELECT THE TRANSACTION TO PRINT OR USE THE NUMBERPAD TO ENTER THE TRANSACTION ID"
                    IDEntryConfirmationTopHeaderText = "CREDIT CARD SIGNATURE SLIP"
                    IDEntryConfirmationCenterText = "SIGNATURE SLIP"
                    IDEntryHeaderText = "ENTER THE TRANSACTION ID"
                    IDEntryTopHeaderText = "CREDIT CARD SIGNATURE SLIP"
                    ConfirmationProcessButtonText = "PRINT SIGNATURE SLIP"
                    TransactionsListVisible = True

                Case 515
                    HideAllScreens()
                    ManagerFunction = eManagerFunction.DownloadParameters
                    SelectedManagerButtonId = 515
                    IDEntryConfirmationTopHeaderText = "DOWNLOAD EMV PARAMETERS"
                    IDEntryConfirmationCenterText = "ADMIN FUNCTIONS"
                    ConfirmationProcessButtonText = "DOWNLOAD"
                    ' This message lasts only until the next click, which clears it at the top of
                    ' this method.
                    IDEntryConfirmationMessageText = "Allow up to 2 minutes for the device to download the EMV parameters and automatically reboot."
                    IDEntryConfirmationVisible = True

                    'This is the trans list filter option, each button sets the index of the current filter
                Case 600 ' Show all
                    ' The filter index is 0 for all, 1 for open and 2 for closed; each filter
                    ' button calls SetTransactionsListButtonVisibility after setting it so the
                    ' buttons match the new index.
                    TransactionsListFilterIndex = 0
                    SetTransactionsListButtonVisibility()

                Case 601 'open only
                    TransactionsListFilterIndex = 1
                    SetTransactionsListButtonVisibility()

                Case 602 ' Closed only
                    TransactionsListFilterIndex = 2
                    SetTransactionsListButtonVisibility()

                Case 801

                    ' Preset buttons only copy a configured amount into ChargeAmount; nothing is
                    ' sent to the processor.
                    ChargeAmount = BarTabPreset1

                Case 802

                    ChargeAmount = BarTabPreset2

                Case 803

                    ChargeAmount = BarTabPreset3

                Case 804

                    ChargeAmount = BarTabPreset4

                Case 901

                    ' The slip type buttons only record the choice; no slip is printed until 402
                    ' runs ProcessPrintSignatureSlip.
                    SignatureSlipButtonSelection = eSignatureSlipType.ByOrderId

                Case 902

                    SignatureSlipButtonSelection = eSignatureSlipType.ByEntry

                Case 903

                    SignatureSlipButtonSelection = eSignatureSlipType.ByShift

            End Select

        Catch ex As Exception
            ' Any button id with no matching case falls through the Select with no effect, so only
            ' real exceptions reach this log.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
