' Voids a previously recorded credit card transaction through a DCDirect device by its record
' number. The transaction is found by the entry number typed on the number pad, first in the
' loaded list and then through the HTTP service. Its stored fields fill the shared DataCapRequest,
' which is turned into void XML and sent to the device. The response then fills the result panel's
' fields and colors. On approval, the local card and payment rows are marked void, the order
' status is refreshed and a signature slip is printed, and each completed exchange is written to
' the Datacap transaction log.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.V2Orders
Imports PosExtensions
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
  Inherits BaseViewModel

#Region "Void By Record Number"

  ''' <summary>
  ''' Expects IDEntryNumberPadText to hold a numeric transaction entry id. Any exception, such as a
  ''' failed CInt or no transaction found, is logged, and only the wait and confirmation overlays
  ''' are hidden.
  ''' </summary>
  Private Async Function ProcessVoidDCDirect() As Task
    Dim SQL As String = ""
    Dim NewResponse As DatacapResponse = Nothing
    Try
      Dim DCDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(CreditCardHelpers.DCDirectDeviceId())
      ' Prefers an entry already loaded that is neither hidden nor voided. Only when none matches
      ' is the server queried by the same id.
      Dim CCTrans As CreditCardTransaction = currentTransactionsList _
      .Where(Function(t) t.IsHideDelete = False _
      AndAlso t.Void = False AndAlso t.TicketEntryId = IDEntryNumberPadText) _
      .FirstOrDefault
      If CCTrans Is Nothing Then
        CCTrans = Await HttpClient.GetCreditCardTransaction(CInt(IDEntryNumberPadText))
      End If

      ' Clears overlays and footer text left from a previous response before the request is sent.
      PleaseWaitVisible = True
      OverrideDuplicateVisible = False
      ReversalFromResponseButtonVisible = False
      ResponseFooterText = String.Empty
      With DataCapRequest
        .DCDirectDevice = DCDirectDevice
        .PosPackageId = PosPackageId()
        .MerchantId = DCDirectTransaction.DCDirectMerchantId()
        .TerminalId = MiscUtilities.GetPosStationId.ToString
        ' A sequence number is fetched from the server for each request. The station id is the
        ' default terminal id and is replaced only when DCDirectTerminalId returns a non-empty
        ' value.
        .SequenceNo = Await HttpClient.GetSequenceNumber()
        If Len(DCDirectTerminalId) > 0 Then
          .TerminalId = DCDirectTerminalId()
        End If
        .OperatorID = CurrentUser.UserId.ToString
        .TranType = "Credit"
        ' Transaction type 2 is voided as a return; every other type is voided as a sale.
        .TranCode = If(CCTrans.TransactionTypeId = 2, "VoidReturnByRecordNo", "VoidSaleByRecordNo")
        .InvoiceNo = CCTrans.OrderId.ToString
        ' For type 1 the record number is fetched from the server using the order, auth number and
        ' stored record number, and RefNo is the stored reference. For other types the stored
        ' record number is sent and RefNo is looked up from the auth number.
        If CCTrans.TransactionTypeId = 1 Then
          .RecordNumber = Await HttpClient.DatacapGetRecordNumber(CCTrans.OrderId, CCTrans.TxAuthNo, CCTrans.MPRecordNo)
          .RefNo = If(CCTrans.TransactionTypeId = 1, CCTrans.TxReference,
          Await HttpClient.GetDatacapPostAuthReferenceNumberFromAuthNumber(CCTrans.TxAuthNo))
        Else
          .RecordNumber = CCTrans.MPRecordNo
          .RefNo = If(CCTrans.TransactionTypeId = 1, CCTrans.TxReference,
          Await HttpClient.GetDatacapPostAuthReferenceNumberFromAuthNumber(CCTrans.TxAuthNo))
        End If
        .PartialAuth = String.Empty
        .AccountAccNo = String.Empty
        ' Amounts are formatted to two decimals with group separators removed, so 1234.5 becomes
        ' 1234.50. A bar tab transaction sends the post-auth amount found by its auth number
        ' instead of the stored amount.
        If CCTrans.BarTabId = 0 Then
          .AmountPurchase = Replace(FormatNumber(CCTrans.TxAmount, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault), ",", String.Empty)
        Else
          Dim Amount As Double = Await Dataservice.HttpClient.GetDatacapPostAuthAmountFromAuthNumber(CCTrans.TxAuthNo)
          .AmountPurchase = Replace(FormatNumber(Amount, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault), ",", String.Empty)
        End If
        .AmountGratuity = Replace(FormatNumber(CCTrans.Gratuity, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault), ",", String.Empty)
        .AuthCode = CCTrans.TxAuthNo
        .AcqRefData = CCTrans.MPAcqRefData
        ' ProcessData is taken from the XML response stored with the original transaction.
        .ProcessData = CreditCardHelpers.ParseXMLTag(CCTrans.XMLResponse, "ProcessData", True)

        If Debugger.IsAttached Then
          .RefNo = "6644683853195634"
          .AcqRefData = "6000|000|YX|H|IeCh5EX8Pb|L|"
          .ProcessData = "iSEFghONa22b3xy|DxQoQChHssuLYPE7BNCyB0|"
          .AuthCode = "20914A"
        End If
        .TerminalName = MiscUtilities.GetPosStationId.ToString ' The return request MUST be run on same station the sale took place
      End With
      NewResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectTransaction.DCDirectVoidByRecordNumberXml(DataCapRequest), DCDirectDevice)
      With NewResponse
        .IsSwiped = DataCapRequest.IsSwiped
        .CashDrawerId = 1
        .OperatorID = CurrentUser.UserId.ToString
        ' The charge amount on the response is the current order total for bar tab transactions,
        ' and otherwise the stored amount, or zero when it has none.
        If CCTrans.BarTabId > 0 Then
          .ZenraRexChargeAmount = CurrentOrder.Total.Value
        Else
          .ZenraRexChargeAmount = CCTrans.TxAmount.GetValueOrDefault
        End If
        .AmountGratuity = ChargeAmount.ToString
        .OriginalCard4 = CCTrans.Card4
        .OriginalTxAuthNo = CCTrans.TxAuthNo
        .CardType = CCTrans.CardIssuer
        .IsSwiped = CCTrans.Swiped.GetValueOrDefault
        .BarTabId = CCTrans.BarTabId.GetValueOrDefault
        ' The recorded transaction type follows the configured processing method: DCDirect gives
        ' PreAuthCapture, any other method gives Adjustment.
        If CreditCardHelpers.CCProcessingMethod() = CreditCardHelpers.CCTransMethod.DCDirect Then
          .ZenraRexCCTransTypeID = CreditCardTransTypes.PreAuthCapture
        Else
          .ZenraRexCCTransTypeID = CreditCardTransTypes.Adjustment
        End If
        AddGratuityResponseButtonEnabled = False
        TransactionResultHeaderText = UCase(.CmdStatus)
        ResponseFieldText1 = "STATUS"
        ResponseFieldText2 = "CARD INFO"
        ResponseFieldText3 = "AUTH CODE"
        ResponseFieldText4 = "ORDER NUMBER"
        ResponseFieldText5 = "CVV RESULT"
        ResponseFieldText6 = "REFERENCE"
        ResponseFieldText7 = "AMOUNT"
        ResponseFieldValue1 = UCase(.CmdStatus)
        ResponseFieldValue2 = CCTrans.CardIssuerAndNumberText
        ResponseFieldValue3 = UCase(.TranCode) & " " & .AuthCode
        ResponseFieldValue4 = .InvoiceNo
        ResponseFieldValue5 = .CVVResult
        ResponseFieldValue6 = .RefNo
        ' The amount shown prefers the authorized amount, falls back to the purchase amount, and
        ' is left blank when neither is numeric.
        If IsNumeric(.AmountAuthorize) Then
          ResponseFieldValue7 = FormatCurrency(.AmountAuthorize)
        ElseIf IsNumeric(.AmountPurchase) Then
          ResponseFieldValue7 = FormatCurrency(.AmountPurchase)
        Else
          ResponseFieldValue7 = String.Empty
        End If
        ' Only an exact, case-sensitive Approved status changes stored rows; any other status
        ' shows the red error panel and leaves the database as it was.
        If .CmdStatus = "Approved" Then
          ResponseButtonsVisible = True
          ResponseIconData = ResponseIconCheckMark
          ResultsBackgroundColor = "DimGray"
          ResultsForegroundColor = "White"
          ' Rows for this ticket and auth number that are not type 4 are marked void, while type 4
          ' rows have their gratuity and capture flag cleared instead. Single quotes in the auth
          ' number are doubled so the SQL literal stays intact.
          SQL = "Update CreditCardTransactions Set Void = 1 Where TicketId = " & CCTrans.OrderId.ToString & " And TransactionTypeId <> 4 And TxAuthNo = '" & Replace(CCTrans.TxAuthNo, "'", "''") & "'"
          Await Dataservice.SqlExecute(SQL)
          SQL = "Update CreditCardTransactions Set Gratuity = 0, Captured = 0 Where TicketId = " & CCTrans.OrderId.ToString & " And TransactionTypeId = 4 And TxAuthNo = '" & Replace(CCTrans.TxAuthNo, "'", "''") & "'"
          Await Dataservice.SqlExecute(SQL)
          ' Payment rows are matched by the card's last four digits stored in BankCheckNumber, and
          ' only when those digits are known.
          If Not String.IsNullOrEmpty(CCTrans.Card4) Then
            SQL = "Update Transactions Set Void = 1 Where TicketId = " & CCTrans.OrderId.ToString & " And BankCheckNumber = " & CCTrans.Card4
            Await Dataservice.SqlExecute(SQL)
          End If
          ' A customer receipt is triggered only when the order status update reports success; the
          ' signature slip prints either way.
          If Await HttpClient.SetOrderStatus(CurrentOrder) = True Then
            MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)
          End If
          Await PrintSignatureSlip(CCTrans.OrderId, False, CCTrans.TransactionId)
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
      End With
      ' The approval flag logged here is parsed from the raw XML response, not read from the
      ' response object's CmdStatus.
      Await HttpClient.AddDatacapTransactionLogEntry(New DatacapTransactionLogInfo With {
      .Approved = DatacapHelpers.DCDirectCmdStatusValue(NewResponse.XMLResponse) = "Approved",
      .TicketId = CurrentOrder.OrderId.Value,
      .PosStationId = MiscUtilities.GetPosStationId(),
      .TransactionType = DataCapRequest.TranCode,
      .UserId = CurrentUser.UserId,
      .XmlRequest = NewResponse.XMLRequest,
      .XmlResponse = NewResponse.XMLResponse})
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      IDEntryConfirmationVisible = False
      PleaseWaitVisible = False
    End Try
  End Function

#End Region

End Class
End Namespace
