' Runs two Datacap DC Direct operations from the credit card screen: a refund of an earlier card
' payment by record number, and an EMV parameter download to the device. Both follow the same
' path. Each fetches the device and a sequence number from the server, fills the shared
' DataCapRequest, builds XML and sends it through DCDirectTransaction. It then writes the outcome
' into the shared response panel properties, whose header, icon, colours and visibility flags the
' view shows. The refund also marks the original rows void, saves the new transaction and prints a
' slip when the status is Approved.
#If DCDirect Then
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports PosExtensions
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


    ''' <summary>
    ''' The loaded transaction that a refund is for: shown, not voided, with the ticket entry id
    ''' typed on the number pad, as the void looks it up. Text that is not a number matches none.
    ''' </summary>
    Private Function MatchesRefundTransaction(t As CreditCardTransaction) As Boolean
        Try
            ' IDEntryNumberPadText is compared with a numeric TicketEntryId, so Visual Basic
            ' converts the text; a failed conversion throws, and the Catch turns that into no
            ' match.
            Return t.IsHideDelete = False AndAlso t.Void = False AndAlso t.TicketEntryId = IDEntryNumberPadText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the payment being refunded and sends a ReturnByRecordNo for the amount on the charge
    ''' pad. On approval it voids the originals, saves the response and prints a slip. Any exception
    ''' shows a red ERROR panel instead.
    ''' </summary>
    Private Async Function ProcessRefundDCDirect() As Task
        Dim response As DatacapResponse

        Try

            Dim cmd As String = String.Empty

            Dim dcDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId())
            ' The list loaded on screen is tried first, so a visible transaction needs no server
            ' round trip.
            Dim ccTransaction = currentTransactionsList.Where(AddressOf MatchesRefundTransaction).FirstOrDefault()

            ' The server lookup happens only when something was typed; an empty pad goes straight
            ' to the placeholder below.
            If ccTransaction Is Nothing AndAlso IDEntryNumberPadText IsNot Nothing AndAlso Len(IDEntryNumberPadText) > 0 Then
                ccTransaction = Await HttpClient.GetCreditCardTransaction(IDEntryNumberPadText)
            End If

            If ccTransaction Is Nothing Then
                ' With no transaction found, a placeholder with zeroed fields lets the request
                ' still be built, so InvoiceNo becomes "0" and the device decides the outcome.
                ccTransaction = New CreditCardTransaction()
                ccTransaction.OrderId = 0
                ccTransaction.TxReference = "0"
                ccTransaction.TxAuthNo = "0"
                ccTransaction.MPRecordNo = "0"
                ccTransaction.MPAcqRefData = "0"
                ccTransaction.Card4 = 0
                ccTransaction.CardIssuer = "0"
                ccTransaction.Swiped = True
                ccTransaction.CardIssuerAndNumberText = "0"
            End If

            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty

            Dim request As DatacapRequest = DataCapRequest
            request.DCDirectDevice = dcDirectDevice
            request.PosPackageId = PosPackageId()
            request.MerchantId = DCDirectTransaction.DCDirectMerchantId()
            request.SequenceNo = Await HttpClient.GetSequenceNumber()
            ' An empty terminal id leaves whatever TerminalId the request already carried.
            If Len(DCDirectTerminalId()) > 0 Then
                request.TerminalId = DCDirectTerminalId()
            End If
            request.OperatorID = CurrentUser.UserId.ToString
            request.TranType = "Credit"
            request.TranCode = "ReturnByRecordNo"

            request.InvoiceNo = ccTransaction.OrderId.ToString

            ' The record number comes from the server, keyed by order, auth number and record
            ' number of the original payment, because ReturnByRecordNo refunds against that stored
            ' record.
            request.RecordNumber = Await HttpClient.DatacapGetRecordNumber(ccTransaction.OrderId, ccTransaction.TxAuthNo, ccTransaction.MPRecordNo)

            request.RefNo = ccTransaction.TxReference
            request.PartialAuth = String.Empty
            request.AccountAccNo = String.Empty
            ' Two decimals with group separators removed: for example "1234.5" formats to
            ' "1,234.50" under a comma-grouping culture, then becomes "1234.50".
            request.AmountPurchase = Replace(FormatNumber(ChargeAmountNumberPadText, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault), ",", String.Empty)
            request.AuthCode = ccTransaction.TxAuthNo
            request.AcqRefData = ccTransaction.MPAcqRefData
            request.TerminalName = GetPosStationId().ToString

            Dim xml As String
            ' The XML is built from the DataCapRequest property and the station id, not from the
            ' local request variable.
            xml = DCDirectTransaction.DCDirectReturnByRecordNumberXml(DataCapRequest, GetPosStationId())

            response = Await DCDirectTransaction.ProcessDCDirectTransaction(xml, dcDirectDevice)

            Dim dcDirectResponse = response

            dcDirectResponse.IsDCDirect = True
            ' This value is replaced below by the original transaction's Swiped flag, so the
            ' original card entry is what is recorded.
            dcDirectResponse.IsSwiped = DataCapRequest.IsSwiped

            dcDirectResponse.CashDrawerId = 1

            dcDirectResponse.ZenraRexCCTransTypeID = 2

            dcDirectResponse.ZenraRexChargeAmount = ChargeAmountNumberPadText

            dcDirectResponse.OperatorID = CurrentUser.UserId.ToString
            dcDirectResponse.AmountGratuity = 0
            dcDirectResponse.OriginalCard4 = ccTransaction.Card4
            dcDirectResponse.OriginalTxAuthNo = ccTransaction.TxAuthNo
            dcDirectResponse.CardType = ccTransaction.CardIssuer
            ' A null Swiped reads as False.
            dcDirectResponse.IsSwiped = ccTransaction.Swiped.GetValueOrDefault()
            dcDirectResponse.BarTabId = 0

            AddGratuityResponseButtonEnabled = False

            TransactionResultHeaderText = UCase(dcDirectResponse.CmdStatus)
            ResponseFieldText1 = "STATUS"
            ResponseFieldText2 = "CARD INFO"
            ResponseFieldText3 = "AUTH CODE"
            ResponseFieldText4 = "ORDER NUMBER"
            ResponseFieldText5 = "CVV RESULT"
            ResponseFieldText6 = "REFERENCE"
            ResponseFieldText7 = "AMOUNT"

            ResponseFieldValue1 = UCase(dcDirectResponse.CmdStatus)
            ResponseFieldValue2 = ccTransaction.CardIssuerAndNumberText
            ' Shows the response TranCode and auth code together, for example "RETURN 123456" when
            ' the device returns those values.
            ResponseFieldValue3 = UCase(dcDirectResponse.TranCode) + " " + dcDirectResponse.AuthCode
            ResponseFieldValue4 = dcDirectResponse.InvoiceNo
            ResponseFieldValue5 = dcDirectResponse.CVVResult
            ResponseFieldValue6 = dcDirectResponse.RefNo
            ' The authorized amount is preferred; if neither amount is numeric the field stays
            ' blank rather than failing in FormatCurrency.
            If IsNumeric(dcDirectResponse.AmountAuthorize) Then
                ResponseFieldValue7 = FormatCurrency(dcDirectResponse.AmountAuthorize, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            ElseIf IsNumeric(dcDirectResponse.AmountPurchase) Then
                ResponseFieldValue7 = FormatCurrency(dcDirectResponse.AmountPurchase, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                ResponseFieldValue7 = String.Empty
            End If
            ' Only the exact text "Approved" counts as success; any other status, including one
            ' with different casing, takes the red path.
            If dcDirectResponse.CmdStatus = "Approved" Then

                ResponseButtonsVisible = True
                ResponseIconData = ResponseIconCheckMark
                ResultsBackgroundColor = "DarkGreen"
                ResultsForegroundColor = "White"

                ' Val turns the invoice text into a number, and a blank becomes 0, so "1052" gives
                ' TicketId = 1052. Single quotes in the auth code are doubled, so AB'1 is sent as
                ' 'AB''1'.
                cmd = "Update CreditCardTransactions Set Void = 1 Where TicketId = " +
                    CLng(Val(dcDirectResponse.InvoiceNo)).ToString + " And TxAuthNo = '" +
                    dcDirectResponse.AuthCode.ToString.Replace("'", "''") + "'"

                Await Dataservice.SqlExecute(cmd)

                ' The second void matches the ticket payment row whose BankCheckNumber equals the
                ' original Card4, so it runs only when that value is present.
                If Not String.IsNullOrEmpty(ccTransaction.Card4) Then
                    cmd = "Update Transactions Set Void = 1 Where TicketId = " +
                        CLng(Val(dcDirectResponse.InvoiceNo)).ToString + " And BankCheckNumber = " +
                        ccTransaction.Card4.ToString

                    Await Dataservice.SqlExecute(cmd)
                End If

                ' The id returned for the saved refund is what the signature slip is printed
                ' against.
                DataCapRequest.NewCCTransactionId = Await HttpClient.SaveDataCapCreditCardTransactionAndReturnId(response)

                ' CInt requires an integer invoice number. If this throws, the void updates above
                ' have already run and the Catch shows ERROR.
                Await PrintSignatureSlip(CInt(DataCapRequest.InvoiceNo), False, DataCapRequest.NewCCTransactionId)

            Else
                ResponseButtonsVisible = False
                ResponseIconData = ResponseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"
                ResponseVisible = True
            End If

            IDEntryConfirmationVisible = False
            PleaseWaitVisible = False
            ResponseVisible = True
            ResponseVisible = True

            ' Clearing the local reference drops nothing else, since response still holds the same
            ' object.
            dcDirectResponse = Nothing

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            TransactionResultHeaderText = "ERROR"
            ResponseFieldValue1 = "ERROR"
            ResponseButtonsVisible = False
            ResponseIconData = ResponseIconError
            ResultsBackgroundColor = "Red"
            ResultsForegroundColor = "White"
            IDEntryConfirmationVisible = False
            PleaseWaitVisible = False
            ResponseVisible = True
        End Try
    End Function

    ''' <summary>
    ''' Asks the device to download EMV parameters and reports the device's status and text response
    ''' in the response panel.
    ''' </summary>
    Private Async Function ProcessDownloadParametersDCDirect() As Task

        Dim response As DatacapResponse


        Try

            Dim dcDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId())


            PleaseWaitVisible = True

            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False

            ResponseFooterText = String.Empty

            Dim request As DatacapRequest = DataCapRequest

            request.DCDirectDevice = dcDirectDevice
            request.PosPackageId = PosPackageId()

            request.OperatorID = CurrentUser.UserId.ToString
            ' Unlike the refund, the terminal id here is always the POS station id.
            request.TerminalId = GetPosStationId.ToString

            request.SequenceNo = Await HttpClient.GetSequenceNumber()

            Dim xml As String = DCDirectTransaction.DCDirectEMVParamDownloadXml(DataCapRequest)

            response = Await DCDirectTransaction.ProcessDCDirectTransaction(xml, dcDirectDevice)

            Dim dcDirectResponse = response

            TransactionResultHeaderText = UCase(dcDirectResponse.CmdStatus)
            ResponseFieldText1 = "STATUS"
            ResponseFieldValue1 = UCase(dcDirectResponse.CmdStatus)

            ResponseFieldText2 = "RESPONSE"

            ResponseFieldValue2 = UCase(dcDirectResponse.TextResponse)

            ReversalFromResponseButtonVisible = False

            ' Success for this command is the status "Success", not the "Approved" used by the
            ' refund.
            If dcDirectResponse.CmdStatus = "Success" Then
                ResponseButtonsVisible = True
                ResponseIconData = ResponseIconCheckMark
                ResultsBackgroundColor = "DarkGreen"
                ResultsForegroundColor = "White"
            Else
                ResponseButtonsVisible = False
                ResponseIconData = ResponseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"
            End If

            IDEntryConfirmationVisible = False
            BatchSummaryVisible = False

            ' Runs after the branch, so the response buttons end hidden whatever the status.
            ResponseButtonsVisible = False
            ResponseVisible = True

            PleaseWaitVisible = False

        Catch ex As Exception
            ' On failure only the wait overlay is removed; the response panel is not shown.
            ErrorLog.WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try

    End Function



End Class
End Namespace
#End If
