' Maps a transaction response onto a DatacapResponse by reading one XML tag per property with
' CreditCardHelpers.ParseXMLTag, so most properties mirror the response tags of the same name. The
' request and response text are also kept on the result. Any exception is logged, and Nothing is
' returned in place of a partly filled object.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class DCDirectTransaction

#Region "ParseResponse"
    ''' <summary>
    ''' xmlRequest is used only to keep a copy on the result; every parsed field comes from
    ''' xmlResponse. Callers must check for Nothing, which signals that parsing failed.
    ''' </summary>
    Public Shared Function ParseResponse(ByVal xmlRequest As String, ByVal xmlResponse As String) As DatacapResponse
        Try
            Dim response As New DatacapResponse
            With response
                .ResponseOrigin = CreditCardHelpers.ParseXMLTag(xmlResponse, "ResponseOrigin", True)
                .DSIXReturnCode = CreditCardHelpers.ParseXMLTag(xmlResponse, "DSIXReturnCode", True)
                .CmdStatus = CreditCardHelpers.ParseXMLTag(xmlResponse, "CmdStatus", True)
                .TextResponse = CreditCardHelpers.ParseXMLTag(xmlResponse, "TextResponse", True)
                .UserTraceData = CreditCardHelpers.ParseXMLTag(xmlResponse, "UserTraceData", True)
                .SequenceNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "SequenceNo", True)
                .MerchantId = CreditCardHelpers.ParseXMLTag(xmlResponse, "MerchantId", True)
                .TerminalId = CreditCardHelpers.ParseXMLTag(xmlResponse, "TerminalId", True)

                .AcctNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "AcctNo", True)
                .ExpDate = CreditCardHelpers.ParseXMLTag(xmlResponse, "ExpDate", True)
                .CardType = CreditCardHelpers.ParseXMLTag(xmlResponse, "CardType", True)
                .TranCode = CreditCardHelpers.ParseXMLTag(xmlResponse, "TranCode", True)
                .AuthCode = CreditCardHelpers.ParseXMLTag(xmlResponse, "AuthCode", True)
                .AVSResult = CreditCardHelpers.ParseXMLTag(xmlResponse, "AVSResult", True)
                .CVVResult = CreditCardHelpers.ParseXMLTag(xmlResponse, "CVVResult", True)
                .VoucherNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "VoucherNo", True)

                .CaptureStatus = CreditCardHelpers.ParseXMLTag(xmlResponse, "CaptureStatus", True)
                .RefNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "RefNo", True)
                .InvoiceNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "InvoiceNo", True)

                ' OperatorID is kept only when it is numeric; an absent, empty or non-numeric
                ' value is replaced with "99". Example: "Test" becomes "99", while "12" stays
                ' "12".
                If IsNumeric(CreditCardHelpers.ParseXMLTag(xmlResponse, "OperatorID", True)) Then
                    .OperatorID = CreditCardHelpers.ParseXMLTag(xmlResponse, "OperatorID", True)
                Else
                    .OperatorID = "99"
                End If

                .Memo = CreditCardHelpers.ParseXMLTag(xmlResponse, "Memo", True)
                ' The amount properties come from the Purchase, Authorize, Gratuity, CashBack and
                ' Balance tags, whose names differ from the property names they fill.
                .AmountPurchase = CreditCardHelpers.ParseXMLTag(xmlResponse, "Purchase", True)
                .AmountAuthorize = CreditCardHelpers.ParseXMLTag(xmlResponse, "Authorize", True)
                .AmountGratuity = CreditCardHelpers.ParseXMLTag(xmlResponse, "Gratuity", True)
                .AmountCashBack = CreditCardHelpers.ParseXMLTag(xmlResponse, "CashBack", True)
                .AmountBalance = CreditCardHelpers.ParseXMLTag(xmlResponse, "Balance", True)

                .AcqRefData = CreditCardHelpers.ParseXMLTag(xmlResponse, "AcqRefData", True)
                .ProcessData = CreditCardHelpers.ParseXMLTag(xmlResponse, "ProcessData", True)

                ' In the stored copies every apostrophe becomes a backtick. The fields above were
                ' already parsed from the unaltered response, so only these two strings are
                ' affected.
                .XMLRequest = Replace(xmlRequest, "'", "`")
                .XMLResponse = Replace(xmlResponse, "'", "`")

                .RecordNo = CreditCardHelpers.ParseXMLTag(xmlResponse, "RecordNo", True)
                .IssueCurrency = CreditCardHelpers.ParseXMLTag(xmlResponse, "IssueCurrency", True)
                .IssueCurrencyPreviousBalance = CreditCardHelpers.ParseXMLTag(xmlResponse, "IssueCurrencyPreviousBalance", True)
                .IssueCurrencyEndingBalance = CreditCardHelpers.ParseXMLTag(xmlResponse, "IssueCurrencyEndingBalance", True)
                .ExchangeRate = CreditCardHelpers.ParseXMLTag(xmlResponse, "ExchangeRate", True)
                .PrePaidExp = CreditCardHelpers.ParseXMLTag(xmlResponse, "PrePaidExp", True)
                ' CardMember is assigned only when the response carries a non-empty
                ' CardholderName, so an empty or missing tag leaves whatever value the new object
                ' already had.
                If Len(CreditCardHelpers.ParseXMLTag(xmlResponse, "CardholderName", True)) > 0 Then
                    .CardMember = CreditCardHelpers.ParseXMLTag(xmlResponse, "CardholderName", True)
                End If
            End With
            Return response
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region
End Class
