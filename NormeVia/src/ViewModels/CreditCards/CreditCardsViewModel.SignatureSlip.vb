' Prints credit card signature slips and shows a confirmation for the credit card view model.
' PrintCreditCardSignatureSlip is the one route to the data service, passing it the slip and
' receipt printer settings. PrintSignatureSlip picks which copies to print from a setting, while
' ProcessPrintSignatureSlip reprints the copies chosen by SignatureSlipButtonSelection for
' ActiveCreditCardTransaction and then fills the response panel with that transaction's details.
' The printing methods log and swallow their exceptions, so callers never see a failure.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.WelsanexLogging
Imports Syncfusion.XForms
Imports SettingsHelpers
Imports HttpClientAPI
Imports Newtonsoft.Json
Imports PosExtensions
Imports PosExtensions.CreditCardHelpers
Imports Microsoft.VisualBasic
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions.WelsanexLogging.eWelsanexScreenItemId
Imports PosExtensions.WelsanexLogging.eWelsanexScreenItemId.cPOSOrderEntry
Imports PosExtensions.WelsanexLogging.eWelsanexScreenItemId.cCreditCardResults


Namespace ViewModels.CreditCards

    Partial Public Class CreditCardsViewModel
        Inherits BaseViewModel


        ''' <summary>
        ''' Only cPOSDc forwards the press; every other method, cPOSDcISO included, leaves the click
        ''' unhandled here.
        ''' </summary>
        Public Async Function MainButtonClicked(ByVal buttonId As Integer) As Task
            If ccMethod() = tCCProcessingMethod.cPOSDc Then
                Await MainButtonClickedDCDirect(buttonId)
            End If
        End Function
        ''' <summary>
        ''' Errors are logged and not rethrown, so callers carry on as if the slip printed.
        ''' </summary>
        Public Async Function PrintCreditCardSignatureSlip(ByVal orderId As Integer, ByVal reprint As Boolean, ByVal transactionId As Integer, ByVal signatureSlipType As eSignatureSlipType) As Task
            Try
                Await Dataservice.PrintSignatureSlip(orderId, reprint, transactionId, Dataservice.CreditCardSignatureSlipSettings, Dataservice.ReceiptPrinterSettings, signatureSlipType)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
        Private Async Function PrintSignatureSlip(ByVal orderId As Integer, ByVal reprint As Boolean, ByVal transactionId As Integer) As Task
            Try
                ' Copies come from the PCCPrintSignatureSlips setting: PearlDefault prints
                ' nothing, MerchantOnly and CustomerOnly print one copy each, and any other value
                ' prints both, merchant first.
                Select Case PCCPrintSignatureSlips()
                    Case tPCCPrintSignatureSlips.PearlDefault
                    Case tPCCPrintSignatureSlips.MerchantOnly
                        Await PrintCreditCardSignatureSlip(orderId, reprint, transactionId, eSignatureSlipType.cMerchantSlip)
                    Case tPCCPrintSignatureSlips.CustomerOnly
                        Await PrintCreditCardSignatureSlip(orderId, reprint, transactionId, eSignatureSlipType.cCustomerSlip)
                    Case Else
                        Await PrintCreditCardSignatureSlip(orderId, reprint, transactionId, eSignatureSlipType.cMerchantSlip)
                        Await PrintCreditCardSignatureSlip(orderId, reprint, transactionId, eSignatureSlipType.cCustomerSlip)
                End Select
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
        Private Async Function ProcessPrintSignatureSlip() As Task
            Try
                ' Both DC variants copy the active order and transaction ids onto DataCapRequest
                ' before any slip prints.
                If ccMethod() = tCCProcessingMethod.cPOSDc Or ccMethod() = tCCProcessingMethod.cPOSDcISO Then
                    DataCapRequest.InvoiceNo = ActiveCreditCardTransaction.OrderId.ToString
                    DataCapRequest.NewCCTransactionId = ActiveCreditCardTransaction.TransactionId
                End If
                ' Every slip printed here is a reprint. A selection other than one copy (the
                ' manager's 514 selects by entry) prints both, as after a sale.
                Dim orderId As Integer = ActiveCreditCardTransaction.OrderId
                ' Reprints pass 0 as the transaction id, not the active transaction's id.
                Dim transactionId = 0
                Select SignatureSlipButtonSelection
                    Case eSignatureSlipType.cCustomerSlip
                        Await PrintCreditCardSignatureSlip(orderId, True, transactionId, eSignatureSlipType.cCustomerSlip)
                    Case eSignatureSlipType.cMerchantSlip
                        Await PrintCreditCardSignatureSlip(orderId, True, transactionId, eSignatureSlipType.cMerchantSlip)
                    Case Else
                        ' Both slips: the customer slip prints first, the reverse of the order in
                        ' PrintSignatureSlip.
                        Await PrintCreditCardSignatureSlip(orderId, True, transactionId, eSignatureSlipType.cCustomerSlip)
                        Await PrintCreditCardSignatureSlip(orderId, True, transactionId, eSignatureSlipType.cMerchantSlip)
                End Select
                ' Because PrintCreditCardSignatureSlip swallows its own errors, this panel appears
                ' even when printing failed. It is skipped only if something in this method
                ' throws, such as ActiveCreditCardTransaction being Nothing. Field 1 is left as
                ' ClearResponseFields sets it.
                ClearResponseFields()
                Dim ccTrans As CreditCardTransaction = ActiveCreditCardTransaction
                ResponseFieldText2 = "ORDER ID"
                ResponseFieldValue2 = ccTrans.OrderId.ToString
                ResponseFieldText3 = "TRANSACTION ID"
                ResponseFieldValue3 = ccTrans.TransactionId.ToString
                ResponseFieldText4 = "TRANSACTION TYPE"
                ResponseFieldValue4 = ccTrans.TransactionTypeText
                ResponseFieldText5 = "DATE"
                ResponseFieldValue5 = ccTrans.TimeDateStamp.ToString
                ResponseFieldText6 = "AUTHORIZED AMOUNT"
                ' FormatCurrency follows the current culture, so a TxAmount of 25.5 shows as
                ' $25.50 under en-US.
                ResponseFieldValue6 = FormatCurrency(ccTrans.TxAmount)
                ResponseFieldText7 = "GRATUITY"
                ResponseFieldValue7 = FormatCurrency(ccTrans.Gratuity)
                ' This drops only the local reference; ActiveCreditCardTransaction still holds the
                ' transaction.
                ccTrans = Nothing
                ResponseIconData = ResponseIconPrinter
                ResponseButtonsVisible = False
                TransactionResultHeaderText = "PRINT SIGNATURE SLIP CONFIRMATION"
                ResultsBackgroundColor = "DarkGreen"
                ResultsForegroundColor = "White"
                ' The footer text is set, but the footer stays hidden.
                ResponseFooterText = "The signature slip has been sent to the receipt printer."
                ResponseFooterVisible = False
                PleaseWaitVisible = False
                ChargeAmountNumberPadVisible = False
                IDEntryConfirmationVisible = False
                ' The response panel is shown last, after the please-wait, number pad and ID entry
                ' panels are hidden.
                ResponseVisible = True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
