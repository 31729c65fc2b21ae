' Runs one card charge through a DCDirect device and turns its reply into screen state, database
' records, printed slips and a log entry. ProcessDCDirect fills the shared DataCapRequest from
' settings, the current order and the current user, then sends it as XML and waits for a
' DatacapResponse. An approved reply is saved as a card transaction and may also become an order
' payment, a bar tab pre-auth, a table status event and printed slips. A reply that is not a
' success or approval is saved as a voided record and prints a void slip. Every reply that arrives
' is logged and followed by a pad reset.
Imports System.Runtime.InteropServices
Imports LormeTia
Imports LormeTia.Enums
Imports HttpClientAPI
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensions.CreditCardHelpers
Imports PosExtensions.DCDirectTransaction
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports NormeVia.ViewModels.Base
Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' The caller must set IsBarTab, IsSwiped, TranType and TranCode on DataCapRequest before
    ''' calling, because this method reads them but never assigns them.
    ''' </summary>
    Private Async Function ProcessDCDirect() As Task

        Try

            ' The device is looked up before any screen state changes, so a failed lookup goes
            ' straight to the Catch with the wait indicator never shown.
            Dim DCDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId)

            ' Clears leftovers from an earlier attempt, so the duplicate override, the reversal
            ' button and the footer text never carry over into this charge.
            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty

            ' The fee setting is a percentage of the charge. For example, a setting of 3 on a
            ' 50.00 charge gives 0.03 × 50 = 1.5, so 51.50 is sent below.
            Dim CCFee As Double = CreditCardProcessingFees * 0.01 * ChargeAmount

            With DataCapRequest

                .DCDirectDevice = DCDirectDevice
                .PosPackageId = PosPackageId()

                ' A new sequence number is fetched from the server for each request, before the
                ' request is sent.
                .SequenceNo = Await HttpClient.GetSequenceNumber


                ' In this bar tab mode the card is opened for zero, so no amount or fee is sent.
                ' The same test at the response picks the transaction type, so the two places must
                ' stay in step.
                If .IsBarTab And DCDirectBarTabMethod() = "0" Then
                    ChargeAmount = 0
                    CCFee = 0
                End If

                .MerchantId = DCDirectMerchantId()
                ' An empty terminal id setting leaves any TerminalId already on the shared request
                ' unchanged.
                If Len(DCDirectTerminalId()) > 0 Then .TerminalId = DCDirectTerminalId()

                .OperatorID = CurrentUser.UserId.ToString()
                .SecureDevice = String.Empty
                .ComPort = String.Empty
                .InvoiceNo = CurrentOrder.OrderId.ToString
                .RecordNumber = String.Empty

                .RefNo = String.Empty
                .PartialAuth = String.Empty
                .AccountAccNo = String.Empty
                ' Purchase and authorize amounts both carry the fee and are rounded to two
                ' decimals as text, because the device request is built from strings.
                .AmountPurchase = FormatNumber(ChargeAmount + CCFee, 2).ToString()
                .AmountAuthorize = FormatNumber(ChargeAmount + CCFee, 2).ToString()
                .AmountGratuity = String.Empty
                ' The gratuity suggestion prompt is sent only when the processing method is
                ' Heartland, and it is based on the charge without the fee.
                .GratuitySuggestionsTag = If(CCProcessingMethod() = CCTransMethod.Heartland, SuggestivePromptTag(ChargeAmount), String.Empty)
                .AmountTax = FormatNumber(CurrentOrder.Tax, 2).ToString()

                .AuthCode = String.Empty
                .AcqRefData = String.Empty
                .AVSAddress = String.Empty
                .AVSZip = String.Empty
                .CVVData = String.Empty
                .TerminalName = GetPosStationId().ToString()
                .ShiftId = String.Empty
                .Signature = String.Empty
                .TranInfoCustomerCode = String.Empty
                .UserFullName = CurrentUser.FullNameFirstLast

            End With


            ' DCDirectXML turns the filled request and the station id into the XML sent to the
            ' device. A Nothing reply is the only case that skips the log entry and the pad reset
            ' further down.
            Dim ProcessDCDirectTransactionResponse As DatacapResponse = Await ProcessDCDirectTransaction(DCDirectXML(DataCapRequest,
                                                                      GetPosStationId.ToString()),
                                                                      DCDirectDevice)

            If ProcessDCDirectTransactionResponse Is Nothing Then ' Connection Failed

                PleaseWaitVisible = False
                ResponseVisible = True
                ResponseButtonsVisible = False

                ResponseIconData = ResponseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"

            Else

                With ProcessDCDirectTransactionResponse

                    ' These fields are stamped onto the reply before it is saved, so the stored
                    ' record carries POS-side data that the device does not return.
                    .IsDCDirect = True
                    .IsSwiped = DataCapRequest.IsSwiped
                    .CashDrawerId = 1
                    .ZenraRexChargeAmount = ChargeAmount + CCFee
                    .OperatorID = CurrentUser.UserId.ToString

                    ' The checks run in order and the first match wins: bar tab zero-amount, then
                    ' debit, then any Datacap method or PreAuth code, then Heartland. If none
                    ' match, the type already on the reply stays.
                    If DataCapRequest.IsBarTab And DCDirectBarTabMethod() = "0" Then
                        .ZenraRexCCTransTypeID = 15 'CreditCardTransactionTypeEnum.CustomTip
                    ElseIf DataCapRequest.TranType = "Debit" Then
                        .ZenraRexCCTransTypeID = CreditCardTransTypes.DebitTransaction
                    ElseIf CCProcessingMethod() = CCTransMethod.Datacap Or DataCapRequest.TranCode = "PreAuth" Then
                        .ZenraRexCCTransTypeID = CreditCardTransTypes.PreAuthorization
                    ElseIf CCProcessingMethod() = CCTransMethod.Heartland Then
                        .ZenraRexCCTransTypeID = CreditCardTransTypes.CaptureTransaction
                    End If

                    ' Adding a tip is offered only for non-debit, non-bar-tab charges. The bar tab
                    ' test comes second, so it overrides the debit test.
                    AddGratuityResponseButtonEnabled = DataCapRequest.TranType <> "Debit"

                    If DataCapRequest.IsBarTab Then AddGratuityResponseButtonEnabled = False

                    TransactionResultHeaderText = UCase(ProcessDCDirectTransactionResponse.CmdStatus)

                    ResponseFieldText1 = "RESPONSE ORIGIN"
                    ResponseFieldText2 = "STATUS"
                    ResponseFieldText3 = "CARD INFO"
                    ResponseFieldText4 = "AUTH CODE"
                    ResponseFieldText5 = "ORDER NUMBER"
                    ResponseFieldText6 = "REFERENCE"
                    ResponseFieldText7 = "AMOUNT"

                    ' ResponseOrigin is not a typed field on the reply, so it is read from the raw
                    ' XML.
                    ResponseFieldValue1 = UCase(ParseXMLTag(ProcessDCDirectTransactionResponse.XMLResponse, "ResponseOrigin", True)) ' "ResponseOrigin"
                    ResponseFieldValue2 = UCase(ProcessDCDirectTransactionResponse.TextResponse) '"Response"
                    ResponseFieldValue3 = ProcessDCDirectTransactionResponse.CardType & " " _
                                          & ProcessDCDirectTransactionResponse.AcctNo '"CardType" "AcctNo"
                    ResponseFieldValue4 = UCase(ProcessDCDirectTransactionResponse.TranCode) & " " & ProcessDCDirectTransactionResponse.AuthCode ' ("TranCode") ("AuthCode")
                    ResponseFieldValue5 = ProcessDCDirectTransactionResponse.InvoiceNo ' "InvoiceNo"
                    ResponseFieldValue6 = ProcessDCDirectTransactionResponse.RefNo  '"RefNo"

                    ' The shown amount prefers the authorized amount and falls back to the
                    ' purchase amount. If neither is numeric, the amount field is left blank.
                    If IsNumeric(ProcessDCDirectTransactionResponse.AmountAuthorize) Then
                        ResponseFieldValue7 = FormatCurrency(ProcessDCDirectTransactionResponse.AmountAuthorize)
                    ElseIf IsNumeric(ProcessDCDirectTransactionResponse.AmountPurchase) Then
                        ResponseFieldValue7 = FormatCurrency(ProcessDCDirectTransactionResponse.AmountPurchase)
                    Else
                        ResponseFieldValue7 = String.Empty
                    End If

                    If IsNumeric(ProcessDCDirectTransactionResponse.AmountAuthorize) Then
                        ProcessDCDirectTransactionResponse.ZenraRexChargeAmount = ProcessDCDirectTransactionResponse.AmountAuthorize
                    ElseIf IsNumeric(ProcessDCDirectTransactionResponse.AmountPurchase) Then
                        ProcessDCDirectTransactionResponse.ZenraRexChargeAmount = ProcessDCDirectTransactionResponse.AmountPurchase
                    End If

                    ' Non-numeric amount strings count as 0, so the subtraction below cannot fail
                    ' on blank fields.
                    Dim ResponseAmountPurchase As Double = If(IsNumeric(ProcessDCDirectTransactionResponse.AmountPurchase),
                        CDbl(ProcessDCDirectTransactionResponse.AmountPurchase),
                        0)

                    Dim ResponseAmountAuthorize As Double = If(IsNumeric(ProcessDCDirectTransactionResponse.AmountAuthorize),
                         CDbl(ProcessDCDirectTransactionResponse.AmountAuthorize),
                         0)

                    Dim ResponseAmountGratuity As Double = If(IsNumeric(ProcessDCDirectTransactionResponse.AmountGratuity),
                        CDbl(ProcessDCDirectTransactionResponse.AmountGratuity),
                        0)

                    ' Adding gratuity does not change the order total.
                    ProcessDCDirectTransactionResponse.ZenraRexChargeAmount = ResponseAmountAuthorize - ResponseAmountGratuity

                    ' This is an exact, case-sensitive match on the typed CmdStatus. The void
                    ' check further down reads the status from the XML instead.
                    If ProcessDCDirectTransactionResponse.CmdStatus = "Approved" Then

                        If ProcessDCDirectTransactionResponse.TextResponse.ToUpper.Contains("PARTIAL AP") Then
                            ResponseBalanceDueVisible = True
                            ' A partial approval covers only part of the purchase. For example, a
                            ' purchase of 80.00 with 50.00 authorized shows a balance due of
                            ' 30.00.
                            ResponseBalanceDueText = $"{TT_BALANCEDUE}: {FormatCurrency(CDbl(ProcessDCDirectTransactionResponse.AmountPurchase) - CDbl(ProcessDCDirectTransactionResponse.AmountAuthorize))}"
                        End If

                        ' A reversal is offered when the response text contains "AP*" or "PARTIAL
                        ' AP", compared in upper case.
                        ReversalFromResponseButtonVisible =
                            If((ProcessDCDirectTransactionResponse.TextResponse.ToUpper.Contains("AP*") Or ProcessDCDirectTransactionResponse.TextResponse.ToUpper.Contains("PARTIAL AP")), True, False)

                        ResponseButtonsVisible = True

                        ResponseIconData = ResponseIconCheckMark
                        ResultsBackgroundColor = "DarkGreen"
                        ResultsForegroundColor = "White"

                        ' The returned id is kept on the shared request because the captured flag,
                        ' the bar tab record and the signature slip below all refer to it.
                        DataCapRequest.NewCCTransactionId = Await HttpClient.SaveDataCapCreditCardTransactionAndReturnId(ProcessDCDirectTransactionResponse)

                        ' A capture that already includes a tip is marked captured at once, since
                        ' no separate tip adjustment is expected for it.
                        If ProcessDCDirectTransactionResponse.ZenraRexCCTransTypeID = CreditCardTransTypes.CaptureTransaction AndAlso
                            ResponseAmountGratuity > 0 Then

                            Dim SqlExec = "Update CreditCardTransactions Set Captured = 1 Where TransactionId = " & DataCapRequest.NewCCTransactionId

                            Await Dataservice.SqlExecute(SqlExec)

                        End If

                        ' Only captures and debits are saved as order payments, with the tip
                        ' passed apart from the amount and the fee passed last. Pre-authorizations
                        ' stay as card records only.
                        If ProcessDCDirectTransactionResponse.ZenraRexCCTransTypeID = CreditCardTransTypes.CaptureTransaction Or
                           ProcessDCDirectTransactionResponse.ZenraRexCCTransTypeID = CreditCardTransTypes.DebitTransaction Then

                            Dim InsertNewCCTransaction As TransactionStatus = Await HttpClient.SaveTransaction(
                                eTransactionType.CreditCard,
                                ProcessDCDirectTransactionResponse.ZenraRexChargeAmount,
                                ProcessDCDirectTransactionResponse.ZenraRexChargeAmount,
                                CInt(Right(ProcessDCDirectTransactionResponse.AcctNo, 4)),
                                ResponseAmountGratuity,
                                CurrentOrder,
                                CurrentUser.CashDrawerAssignment,
                                AutoSettleFractionalBalance,
                                AutoSettleOrdersWithNoTransactions,
                                0,
                                0,
                                CCFee)


                            ' The reference number goes into the payment's ExtendedInfo, with
                            ' single quotes doubled so they stay inside the SQL string literal.
                            Dim SqlExec = "Update Transactions Set ExtendedInfo = '" & Replace(ProcessDCDirectTransactionResponse.RefNo, "'", "''") & "' Where TransactionId = " & InsertNewCCTransaction.TransactionId

                            Await Dataservice.SqlExecute(SqlExec)

                        End If

                        If DataCapRequest.IsBarTab Then

                            ' When the card has no member name, it is labeled by its last four
                            ' digits, for example "CARD 1234", and the keyboard is shown to ask
                            ' for a tab name.
                            If Len(ProcessDCDirectTransactionResponse.CardMember) = 0 Then

                                ProcessDCDirectTransactionResponse.CardMember = "CARD " & Right(ProcessDCDirectTransactionResponse.AcctNo, 4).ToString

                                ShowKeyboard(eOnScreenKeyboardType.BarTab, "ENTER THE BAR TAB NAME", 50, "", "", CurrentOrder.OrderId.GetValueOrDefault, False)

                            End If

                            ' The bar tab is linked to the saved card transaction id and the
                            ' order, and its new id is kept in NewDatacapBarTabId.
                            NewDatacapBarTabId = Await HttpClient.SaveBarTabPreAuth(ProcessDCDirectTransactionResponse.CardMember,
                                                                                ProcessDCDirectTransactionResponse.ZenraRexChargeAmount,
                                                                                DataCapRequest.NewCCTransactionId,
                                                                                CurrentOrder.OrderId.GetValueOrDefault)

                        End If


                        ' With this setting on and the Datacap method in use, every bar tab row
                        ' for this ticket is hidden.
                        If openBarTabsListHideOpenPreAuths And CCProcessingMethod() = CCTransMethod.Datacap Then

                            Dim SqlExec = "Update BarTabs Set Hide=1 Where TicketId = " & CurrentOrder.OrderId.ToString
                            Await Dataservice.SqlExecute(SqlExec)

                        End If

                        ' The customer receipt trigger fires only when the server reports that the
                        ' order status changed.
                        Dim OrderStatusChanged As Boolean = Await HttpClient.SetOrderStatus(CurrentOrder)

                        If OrderStatusChanged Then ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)

                        If Not DataCapRequest.IsBarTab Then

                            ' Bar tabs print no signature slip or pay-now receipt here, because
                            ' the card stays open on the tab.
                            Await PrintSignatureSlip(DataCapRequest.InvoiceNo, False, DataCapRequest.NewCCTransactionId)

                        End If

                        If _settleScreenClasses.PayNowReceipt AndAlso Not DataCapRequest.IsBarTab Then
                            Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault, False, False, False, False, False, "", True)
                        End If

                        If CurrentOrder.SeatingChartId > 0 AndAlso TableStatusEnabled Then

                            ' The status applied after payment comes from a setting and is
                            ' recorded as a new, unsynced event for the order's table.
                            Dim tableStatusAfterPayment As Double = Await GetNumericSetting("TableStatusAfterPayment")

                            Dim TableEvent = New TableStatusEvent With
                               {.Archived = False,
                                       .IsSynced = False,
                                       .RowGuid = Guid.NewGuid(),
                                       .SeatingChartId = CurrentOrder.SeatingChartId.GetValueOrDefault,
                                       .TableStatusId = tableStatusAfterPayment,
                                       .TicketId = CurrentOrder.TicketId,
                                       .TimeDateStamp = Now,
                                       .UserId = CurrentUser.UserId
                               }

                            Await HttpClient.SaveTableStatusEvent(TableEvent)

                        End If

                    Else

                            ' Any other CmdStatus is treated as not approved: the response buttons
                            ' are hidden and the error styling is shown.
                            ResponseButtonsVisible = False

                            ResponseIconData = ResponseIconError

                            ResultsBackgroundColor = "Red"
                            ResultsForegroundColor = "White"

                        End If

                        ' This runs whether or not the reply was approved above, but acts only
                        ' when the XML CmdStatus is neither Success nor Approved.
                        If Not (DatacapHelpers.DCDirectCmdStatusMatch(ProcessDCDirectTransactionResponse.XMLResponse, "Success") Or
                           DatacapHelpers.DCDirectCmdStatusMatch(ProcessDCDirectTransactionResponse.XMLResponse, "Approved")) Then

                            ' The invoice number is set to the current order before saving, so the
                            ' voided record is still tied to this order.
                            ProcessDCDirectTransactionResponse.InvoiceNo = CurrentOrder.OrderId.ToString()

                            DataCapRequest.NewCCTransactionId = Await HttpClient.SaveDataCapCreditCardTransactionAndReturnId(ProcessDCDirectTransactionResponse)

                            ' The failed attempt is stored as a voided record, with its status
                            ' value kept in CustomerCode and quotes doubled for SQL.
                            Dim SqlExec = "Update CreditCardTransactions Set Void = 1, " &
                                          "CustomerCode = '" & Replace(DatacapHelpers.DCDirectCmdStatusValue(ProcessDCDirectTransactionResponse.XMLResponse), "'", "''") & "' " &
                                          "Where TransactionId = " & DataCapRequest.NewCCTransactionId

                            Await Dataservice.SqlExecute(SqlExec)

                            SignatureSlipType = eSignatureSlipType.Void

                            Await PrintCreditCardSignatureSlip(DataCapRequest.InvoiceNo, False, DataCapRequest.NewCCTransactionId, SignatureSlipType)

                        End If

                        PleaseWaitVisible = False

                        ' An ABORTED response hides the result panel instead of showing it.
                        If ProcessDCDirectTransactionResponse.TextResponse = "ABORTED" Then
                            ResponseVisible = False

                        Else
                            ResponseVisible = True
                        End If

                    End With


                ' Approved here comes from the XML status value, and the log keeps the raw request
                ' and response for each reply that reached this point.
                Await HttpClient.AddDatacapTransactionLogEntry(New DatacapTransactionLogInfo With
                                                           {
                                                           .Approved = DatacapHelpers.DCDirectCmdStatusValue(ProcessDCDirectTransactionResponse.XMLResponse) = "Approved",
                                                           .TicketId = CurrentOrder.OrderId.Value,
                                                           .PosStationId = GetPosStationId(),
                                                           .TransactionType = DataCapRequest.TranCode,
                                                           .UserId = CurrentUser.UserId,
                                                           .XmlRequest = ProcessDCDirectTransactionResponse.XMLRequest,
                                                           .XmlResponse = ProcessDCDirectTransactionResponse.XMLResponse
                                                       })

                ' The pad is reset after the log entry, once any reply has been handled.
                Await ProcessEMVPadReset()

            End If

        Catch ex As Exception

            ' Any exception is only logged and the wait indicator is hidden, so the result panel
            ' keeps whatever state it had reached.
            ErrorLog.WriteErrorLog(ex, "ProcessDCDirect")

            PleaseWaitVisible = False

        End Try


    End Function


End Class
End Namespace
