' Adds a tip to an already approved card transaction by sending an adjust or capture request
' through the DCDirect device, then recording and showing the result. ProcessAddGratuityDCDirect
' takes the first loaded transaction that passes CreditCardTransactionByApproved, or fetches one
' by the typed entry id if none passes. It fills the shared DataCapRequest, sends it, and maps the
' reply into the response panel properties. On approval it saves or updates transaction rows,
' updates bar tabs and the order status, and may print a signature slip. Runs that reach the end
' are written to the transaction log.
Imports LormeTia
Imports LormeTia.User.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits Base.BaseViewModel

    ''' <summary>
    ''' The loaded approved transaction that a tip is added to: not voided, its result (the
    ''' terminal's CmdStatus) Approved, with the ticket entry id typed on the number pad.
    ''' </summary>
    Private Function CreditCardTransactionByApproved(t As CreditCardTransaction) As Boolean
        ' The Try turns any exception from reading the entry, including a Nothing entry in the
        ' list, into no match, so the Where filter in ProcessAddGratuityDCDirect keeps going.
        Try
            ' The result text is matched without regard to case, so "APPROVED" also passes.
            Return t.Void = False AndAlso String.Equals(t.TxResult, "Approved", StringComparison.OrdinalIgnoreCase) AndAlso
                t.TicketEntryId = _IDEntryNumberPadText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Private Async Function ProcessAddGratuityDCDirect() As Task
        Try
            ' The device is looked up once and used both in the request and when the XML is sent.
            Dim dcDirectDevice = Await HttpClient.DCDirectDevice(CreditCardHelpers.DCDirectDeviceId())
            Dim creditCardTransaction As CreditCardTransaction = currentTransactionsList.Where(AddressOf CreditCardTransactionByApproved).FirstOrDefault
            ' When no loaded transaction matches, the typed id is used to fetch one from the
            ' server; if that also returns Nothing, the next line throws and the Catch ends the
            ' run.
            If creditCardTransaction Is Nothing Then creditCardTransaction = Await HttpClient.GetCreditCardTransaction(_IDEntryNumberPadText)
            Dim xmlResponse = creditCardTransaction.XMLResponse
            ' For type 1 transactions, an adjust-by-record-number call refreshes MPAcqRefData,
            ' TxAuthNo and the XML used for ProcessData below. The loaded values are kept unless
            ' the call returns a transaction with a positive TransactionId.
            If creditCardTransaction.TransactionTypeId = 1 Then
                Dim newCreditCardTransaction = Await HttpClient.AdjustByRecordNoTransaction(creditCardTransaction.TxReference, creditCardTransaction.OrderId)
                If newCreditCardTransaction IsNot Nothing Then
                    If newCreditCardTransaction.TransactionId > 0 Then
                        creditCardTransaction.MPAcqRefData = newCreditCardTransaction.MPAcqRefData
                        creditCardTransaction.TxAuthNo = newCreditCardTransaction.TxAuthNo
                        xmlResponse = newCreditCardTransaction.XMLResponse
                    End If
                End If
            End If
            ' Clears the previous result's footer and buttons before the wait indicator shows, so
            ' stale output is not left on screen during the request.
            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty
            With DataCapRequest
                .DCDirectDevice = dcDirectDevice
                .PosPackageId = PosPackageId()
                .MerchantId = DCDirectTransaction.DCDirectMerchantId
                .SequenceNo = Await HttpClient.GetSequenceNumber()
                ' TerminalId is only overwritten when one is configured; otherwise the value
                ' already held by the shared DataCapRequest stays.
                If Len(DCDirectTerminalId()) > 0 Then .TerminalId = DCDirectTerminalId()
                .OperatorID = CurrentUser.UserId.ToString
                .TranType = "Credit"
                ' Only a type 4 transaction that is not yet captured is sent as a capture; every
                ' other case is sent as an adjustment.
                .TranCode = If((creditCardTransaction.TransactionTypeId = 4 And Not creditCardTransaction.Captured), "PreAuthCaptureByRecordNo", "AdjustByRecordNo")
                .SecureDevice = String.Empty
                .ComPort = String.Empty
                .InvoiceNo = creditCardTransaction.OrderId.ToString
                ' Captured type 4 transactions take both record number and reference from the
                ' post-auth lookups; all others take the record number from the standard lookup
                ' and reuse the stored TxReference.
                If creditCardTransaction.TransactionTypeId = 4 And creditCardTransaction.Captured Then
                    .RecordNumber = Await HttpClient.DatacapGetPostAuthRecordNumber(creditCardTransaction.OrderId, creditCardTransaction.TxAuthNo, creditCardTransaction.MPRecordNo)
                    .RefNo = Await HttpClient.DatacapGetPostAuthReferenceNumber(creditCardTransaction.OrderId, creditCardTransaction.TxAuthNo, creditCardTransaction.MPRecordNo)
                Else
                    .RecordNumber = Await HttpClient.DatacapGetRecordNumber(creditCardTransaction.OrderId, creditCardTransaction.TxAuthNo, creditCardTransaction.MPRecordNo)
                    .RefNo = creditCardTransaction.TxReference
                End If
                .PartialAuth = String.Empty
                .AccountAccNo = String.Empty
                ' Non-numeric pad text gives a tip of 0 rather than an error.
                Dim amount As Double = If(IsNumeric(ChargeAmountNumberPadText), CDbl(ChargeAmountNumberPadText), 0)
                ' The fee is a percentage of the tip. With a fee of 3 and a tip of 10, it adds
                ' 0.30, giving "10.30". With CreditCardProcessingFeeOnTips off, the result is
                ' "10.00". Grouping commas are stripped, so 1234.5 becomes "1234.50".
                Dim additionalFeeAmount As Double = (CreditCardProcessingFees * 0.01) * amount
                If Not CreditCardProcessingFeeOnTips Then additionalFeeAmount = 0
                .AmountGratuity = Replace(FormatNumber(amount + additionalFeeAmount, 2), ",", String.Empty)
                ' Without a bar tab, purchase and authorize amounts are both the original amount.
                ' For a tab, authorize adds the tip to the tab total: a total of 50.00 and a tip
                ' of "10.30" gives 60.30.
                If creditCardTransaction.BarTabId = 0 Then
                    .AmountPurchase = Replace(FormatNumber(creditCardTransaction.TxAmount, 2), ",", String.Empty)
                    .AmountAuthorize = Replace(FormatNumber(creditCardTransaction.TxAmount, 2), ",", String.Empty)
                Else
                    .AmountPurchase = Replace(FormatNumber(ActiveCreditCardTransaction.BarTabOrderTotal, 2), ",", String.Empty)
                    .AmountAuthorize = Replace(FormatNumber(ActiveCreditCardTransaction.BarTabOrderTotal + CDbl(.AmountGratuity), 2), ",", String.Empty)
                End If
                .AuthCode = creditCardTransaction.TxAuthNo
                .AcqRefData = creditCardTransaction.MPAcqRefData
                .ProcessData = CreditCardHelpers.ParseXMLTag(xmlResponse, "ProcessData", True)
                .AVSAddress = String.Empty
                .AVSZip = String.Empty
                .CVVData = String.Empty
                .TerminalName = MiscUtilities.GetPosStationId().ToString
                .ShiftId = String.Empty
                .Signature = String.Empty
                .TranInfoCustomerCode = String.Empty
                .UserFullName = CurrentUser.FullNameFirstLast
            End With
            ' The XML is built from the request just filled plus the station id, then sent to the
            ' device, which returns the response object used below.
            Dim DCDirectXML = DCDirectTransaction.DCDirectXML(DataCapRequest, MiscUtilities.GetPosStationId.ToString)
            Dim dcDirectResponse As DatacapResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectXML, dcDirectDevice)
            Dim response As DatacapResponse = dcDirectResponse
            response.IsDCDirect = True
            response.IsSwiped = DataCapRequest.IsSwiped
            response.CashDrawerId = 1
            response.OperatorID = CurrentUser.UserId.ToString
            ' IsZeroAuthSale is not set here, so it comes from earlier state on DataCapRequest.
            ' Normal runs charge the tab total or original amount, with a missing amount read as
            ' 0, and carry the tip. Zero-auth runs charge the tip amount and send a gratuity of 0.
            If Not DataCapRequest.IsZeroAuthSale Then
                If creditCardTransaction.BarTabId > 0 Then
                    response.ZenraRexChargeAmount = CurrentOrder.Total
                Else
                    response.ZenraRexChargeAmount = creditCardTransaction.TxAmount.GetValueOrDefault
                End If
                response.AmountGratuity = ChargeAmount
            Else
                response.ZenraRexChargeAmount = ChargeAmount
                response.AmountGratuity = 0
            End If
            response.OriginalCard4 = creditCardTransaction.Card4
            response.OriginalTxAuthNo = creditCardTransaction.TxAuthNo
            response.CardType = creditCardTransaction.CardIssuer
            response.IsSwiped = creditCardTransaction.Swiped
            response.BarTabId = creditCardTransaction.BarTabId
            ' Zero-auth wins first. Online processing or a capture code then gives PreAuthCapture,
            ' and everything else is recorded as an Adjustment.
            If DataCapRequest.IsZeroAuthSale Then
                response.ZenraRexCCTransTypeID = CreditCardTransTypes.PreAuthorization
            ElseIf CreditCardHelpers.CCProcessingMethod = CreditCardHelpers.CCTransMethod.ProcessOnline Or DataCapRequest.TranCode = "PreAuthCaptureByRecordNo" Then
                response.ZenraRexCCTransTypeID = CreditCardTransTypes.PreAuthCapture 'if from pay after the fact or pay at end of night always capture
            Else
                response.ZenraRexCCTransTypeID = CreditCardTransTypes.Adjustment
            End If
            ' The add-gratuity button on the result screen is only enabled after a zero-auth sale.
            AddGratuityResponseButtonEnabled = DataCapRequest.IsZeroAuthSale
            TransactionResultHeaderText = UCase(response.CmdStatus)
            ResponseFieldText1 = "RESPONSE ORIGIN"
            ResponseFieldText2 = "STATUS"
            ResponseFieldText3 = "CARD INFO"
            ResponseFieldText4 = "AUTH CODE"
            ResponseFieldText5 = "ORDER NUMBER"
            ResponseFieldText6 = "REFERENCE"
            ResponseFieldText7 = "AMOUNT"
            ResponseFieldValue1 = UCase(CreditCardHelpers.ParseXMLTag(response.XMLResponse, "ResponseOrigin", True))
            ResponseFieldValue2 = UCase(response.CmdStatus)
            ResponseFieldValue3 = creditCardTransaction.CardIssuerAndNumberText
            ResponseFieldValue4 = UCase(response.TranCode) & " " & response.AuthCode
            ResponseFieldValue5 = response.InvoiceNo
            ResponseFieldValue6 = response.RefNo
            ' The amount shown prefers AmountAuthorize, falls back to AmountPurchase, and is blank
            ' when neither is numeric.
            If IsNumeric(response.AmountAuthorize) Then
                ResponseFieldValue7 = FormatCurrency(response.AmountAuthorize)
            ElseIf IsNumeric(response.AmountPurchase) Then
                ResponseFieldValue7 = FormatCurrency(response.AmountPurchase)
            Else
                ResponseFieldValue7 = String.Empty
            End If
            ' This check is case-sensitive, unlike the one in CreditCardTransactionByApproved.
            If response.CmdStatus = "Approved" Then
                ResponseButtonsVisible = True
                ResponseIconData = ResponseIconCheckMark
                ResultsBackgroundColor = "DarkGreen"
                ResultsForegroundColor = "White"
                ' The saved id stays on DataCapRequest so SaveBarTabPreAuth and PrintSignatureSlip
                ' below can refer to the new row.
                DataCapRequest.NewCCTransactionId = Await HttpClient.SaveDataCapCreditCardTransactionAndReturnId(dcDirectResponse)
                ' Capture and zero-auth runs void earlier post-auth records for this order and
                ' card, then save a fresh transaction.
                If response.ZenraRexCCTransTypeID = CreditCardTransTypes.PreAuthCapture Or DataCapRequest.IsZeroAuthSale Then
                    Dim transactionstatus = Await HttpClient.VoidExistingDataCapPostAuthTransactions(creditCardTransaction.OrderId, creditCardTransaction.Card4)
                    Dim status As TransactionStatus
                    If creditCardTransaction.BarTabId > 0 Then
                        ' The fee here is charged on the order total: a total of 40 with a fee of
                        ' 3 gives 1.20.
                        Dim feeAmount = (CreditCardProcessingFees * 0.01) * CurrentOrder.Total
                        status = Await HttpClient.SaveTransaction(eTransactionType.CreditCard, CurrentOrder.Total, CurrentOrder.Total, creditCardTransaction.Card4, If(DataCapRequest.IsZeroAuthSale, 0, ChargeAmount), CurrentOrder, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0, feeAmount)
                    Else
                        Dim feeAmount = (CreditCardProcessingFees * 0.01) * creditCardTransaction.TxAmount
                        ' GetValueOrDefault turns a missing original amount into 0 for both
                        ' amounts and the fee.
                        status = Await HttpClient.SaveTransaction(eTransactionType.CreditCard, creditCardTransaction.TxAmount.GetValueOrDefault, creditCardTransaction.TxAmount.GetValueOrDefault, creditCardTransaction.Card4, 0, CurrentOrder, CurrentUser.CashDrawerAssignment, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0, feeAmount.GetValueOrDefault)
                    End If
                    If Not DataCapRequest.IsZeroAuthSale Then
                        ' The tip is written onto the row just saved, found by its id. Str always
                        ' uses a period as the decimal separator.
                        Await Dataservice.SqlExecute("Update Transactions Set GratuityAmount = " & Str(ChargeAmount) & " Where TransactionId = " & status.TransactionId)
                    End If
                Else
                    ' Adjustments save no new row. Instead they update the existing type 2 row
                    ' matched by order, card last four and reference, with single quotes doubled
                    ' so the reference fits the SQL literal.
                    Await Dataservice.SqlExecute("Update Transactions Set GratuityAmount = " & Str(ChargeAmount) & " Where TicketId = " & CurrentOrder.OrderId.ToString & " And TransactionTypeId = 2 And BankCheckNumber = " & creditCardTransaction.Card4 & " And ExtendedInfo = '" & If(creditCardTransaction.TxReference, String.Empty).Replace("'", "''") & "'")
                End If
                If DataCapRequest.IsBarTab AndAlso Not DataCapRequest.IsZeroAuthSale Then
                    ' A missing card member name falls back to the last four account digits, e.g.
                    ' "CARD 1234".
                    If Len(response.CardMember) = 0 Then response.CardMember = "CARD " & Right(response.AcctNo, 4).ToString
                    ' Captures have already settled, so only non-capture tab runs record a
                    ' pre-auth for the tab.
                    If response.ZenraRexCCTransTypeID <> CreditCardTransTypes.PreAuthCapture Then
                        Await HttpClient.SaveBarTabPreAuth(response.CardMember, response.ZenraRexChargeAmount, DataCapRequest.NewCCTransactionId, CurrentOrder.OrderId)
                    End If
                ElseIf openBarTabsListHideOpenPreAuths Then
                    Await Dataservice.SqlExecute("Update BarTabs Set Hide=1 Where TicketId = " & CurrentOrder.OrderId.ToString)
                End If
                ' Online processing also hides the tab rows even when the run was a bar tab, as
                ' long as it was not zero-auth.
                If openBarTabsListHideOpenPreAuths AndAlso CreditCardHelpers.CCProcessingMethod = CreditCardHelpers.CCTransMethod.ProcessOnline AndAlso Not DataCapRequest.IsZeroAuthSale Then
                    Await Dataservice.SqlExecute("Update BarTabs Set Hide=1 Where TicketId = " & CurrentOrder.OrderId.ToString)
                End If
                ' The customer receipt is only triggered when the status update reports success.
                If Await HttpClient.SetOrderStatus(CurrentOrder) Then
                    MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
                End If
                If DataCapRequest.IsBarTab AndAlso DataCapRequest.IsZeroAuthSale Then
                    ' InvoiceNo was set from OrderId, so CInt turns it back into the order number.
                    Await PrintSignatureSlip(CInt(DataCapRequest.InvoiceNo), False, DataCapRequest.NewCCTransactionId)
                End If
            Else
                ' A declined or failed reply saves nothing and updates no rows; it only shows the
                ' error styling.
                ResponseButtonsVisible = False
                ResponseIconData = ResponseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"
                ResponseVisible = True
            End If
            IDEntryConfirmationVisible = False
            PleaseWaitVisible = False
            ResponseVisible = True
            ' An aborted reply hides the response panel that the line above just showed.
            If response.TextResponse = "ABORTED" Then
                ResponseVisible = False
            Else
                ResponseVisible = True
            End If
            response = Nothing
            ' The approval flag is read from the raw reply XML through dcDirectResponse, because
            ' response was set to Nothing above.
            Await HttpClient.AddDatacapTransactionLogEntry(New DatacapTransactionLogInfo With {
                .Approved = (DatacapHelpers.DCDirectCmdStatusValue(dcDirectResponse.XMLResponse) = "Approved"),
                .TicketId = CurrentOrder.OrderId,
                .PosStationId = MiscUtilities.GetPosStationId,
                .TransactionType = DataCapRequest.TranCode,
                .UserId = CurrentUser.UserId,
                .XmlRequest = dcDirectResponse.XMLRequest,
                .XmlResponse = dcDirectResponse.XMLResponse
            })
        Catch ex As Exception
            ' Any exception ends the run with only the wait indicator reset; panel values already
            ' set remain, and no log entry is written.
            ErrorLog.WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try
    End Function

End Class
End Namespace
