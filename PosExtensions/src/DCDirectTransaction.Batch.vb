' Builds the administrative batch requests (summary and close) as XML strings, and reads batch
' close responses back either as a single item count or as a formatted text report. The request
' builders share the merchant id, terminal id and package id helpers defined in the other parts of
' this class. Every method here logs exceptions through ErrorLog and returns a fallback value
' instead of throwing. DCDirectBatchCloseXML is overloaded: the instance form parses a response
' and the shared form builds a close request, so the argument types decide which one runs.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class DCDirectTransaction


    ''' <summary>
    ''' Derives the number of items in a batch from a response. A numeric BatchItemCount wins;
    ''' otherwise the four purchase and return counts are summed, and each non-numeric one counts as
    ''' zero. Example: with no BatchItemCount, CreditPurchaseCount 5, DebitPurchaseCount 2,
    ''' CreditReturnCount 1 and no DebitReturnCount, the result is "8". Any exception is logged and
    ''' the string "Error" comes back instead of a number.
    ''' </summary>
    Public Function DCDirectBatchCloseXML(ByVal xmlResponse As String, ByVal posStationId As Integer) As String
        Try
            Dim ReturnMessage As String = String.Empty

            Dim NetBatchTotal As String
            Dim BatchItemCount As String
            Dim CreditPurchaseCount As String
            Dim DebitPurchaseCount As String
            Dim CreditReturnCount As String
            Dim DebitReturnCount As String
            Dim BatchTotalCount As Integer = 0

            BatchItemCount = CreditCardHelpers.ParseXMLTag(xmlResponse, "BatchItemCount", True)
            CreditPurchaseCount = CreditCardHelpers.ParseXMLTag(xmlResponse, "CreditPurchaseCount", True)
            DebitPurchaseCount = CreditCardHelpers.ParseXMLTag(xmlResponse, "DebitPurchaseCount", True)
            CreditReturnCount = CreditCardHelpers.ParseXMLTag(xmlResponse, "CreditReturnCount", True)
            DebitReturnCount = CreditCardHelpers.ParseXMLTag(xmlResponse, "DebitReturnCount", True)

            If IsNumeric(BatchItemCount) Then
                BatchTotalCount = CInt(BatchItemCount)
            Else
                BatchTotalCount += If(IsNumeric(CreditPurchaseCount), CInt(CreditPurchaseCount), 0)
                BatchTotalCount += If(IsNumeric(DebitPurchaseCount), CInt(DebitPurchaseCount), 0)
                BatchTotalCount += If(IsNumeric(CreditReturnCount), CInt(CreditReturnCount), 0)
                BatchTotalCount += If(IsNumeric(DebitReturnCount), CInt(DebitReturnCount), 0)
            End If

            Return BatchTotalCount.ToString()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "Error"
        End Try
    End Function

    ''' <summary>
    ''' Always yields an empty string, so the requests that append it carry no terminal id element.
    ''' </summary>
    Private Shared Function DCDirectTerminalIdTag() As String
        Try
            Return ""
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Builds an Admin BatchSummary request for operator userId, with posPackageId passed through
    ''' PosPackageIdTag. Some elements are written without a line break after them, which still
    ''' gives the same XML elements because whitespace between tags is not significant. Returns
    ''' Nothing if building fails.
    ''' </summary>
    Public Shared Function DCDirectBatchSummaryXML(ByVal userId As Integer,
                                                   ByVal posPackageId As String) As String
        Try

            Dim Request As String = ""
            Request &= "<?xml version=""1.0""?>" & vbCr
            Request &= "<TStream>" & vbCr
            Request &= "<Admin>" & vbCr
            Request &= "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr
            Request &= DCDirectTerminalIdTag()
            Request &= PosPackageIdTag(posPackageId)
            Request &= "<TranType>Administrative</TranType>"
            Request &= "<TranCode>BatchSummary</TranCode>" & vbCr
            Request &= "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr
            Request &= "<OperatorID>" & userId & "</OperatorID>"
            Request &= "<SequenceNo>0010010000</SequenceNo>" & vbCrLf
            Request &= "    </Admin>" & vbCr
            Request &= "</TStream>" & vbCr

            Return Request
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Builds the Admin BatchClose request. batchNo, batchItemCount and netBatchTotal are inserted
    ''' exactly as given, with no formatting or escaping, so callers must pass them already in the
    ''' form the device expects. Returns Nothing on failure.
    ''' </summary>
    Public Shared Function DCDirectBatchCloseXML(ByVal userId As Integer,
                                                 ByVal batchNo As String,
                                                 ByVal batchItemCount As String,
                                                 ByVal netBatchTotal As String) As String
        Try

            Dim Request As String = ""
            Request &= "<?xml version=""1.0""?>" & vbCr
            Request &= "<TStream>" & vbCr
            Request &= "<Admin>" & vbCr
            Request &= "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr
            Request &= DCDirectTerminalIdTag()
            ' Unlike the summary request, the package id here is a fixed literal rather than a
            ' value passed through PosPackageIdTag.
            Request &= "<POSPackageID>WelsanexPOS 9.4</POSPackageID>"
            Request &= "<TranType>Administrative</TranType>"
            Request &= "<TranCode>BatchClose</TranCode>" & vbCr
            Request &= "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr
            Request &= "<OperatorID>" & userId & "</OperatorID>"
            Request &= "<SequenceNo>0010010000</SequenceNo>" & vbCrLf
            Request &= "<BatchNo>" & batchNo & "</BatchNo>" & vbCrLf
            Request &= "<BatchItemCount>" & batchItemCount & "</BatchItemCount>" & vbCrLf
            Request &= "<NetBatchTotal>" & netBatchTotal & "</NetBatchTotal>" & vbCrLf
            Request &= "    </Admin>" & vbCr
            Request &= "</TStream>" & vbCr

            Return Request
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a batch close response into a readable report with one labelled field per line and the
    ''' labels padded to one column. Amount tags pass through FormatCurrency, which follows the
    ''' current culture. If any amount value is not numeric, FormatCurrency throws, and the whole
    ''' report is replaced by String.Empty rather than a partial text. Count and status fields are
    ''' copied exactly as returned.
    ''' </summary>
    Public Function FormatDatacapBatchClose(ByVal strXmlResponse As String) As String
        Try
            Dim strDescription As String = String.Empty


            strDescription = _
                String.Empty + "Status:                   " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "CmdStatus", True) + vbCrLf + _
                "Response:                 " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "TextResponse", True) + vbCrLf + _
                "User Trace Data:          " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "UserTraceData", True) + vbCrLf + _
                "Merchant ID:              " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "MerchantId", True) + vbCrLf + _
                "Batch No:                 " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "BatchNo", True) + vbCrLf + _
                "Net Batch Total:          " + FormatCurrency(CreditCardHelpers.ParseXMLTag(strXmlResponse, "NetBatchTotal", True)) + vbCrLf + _
                "Credit Purchase Count:    " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "CreditPurchaseCount", True) + vbCrLf + _
                "Credit Purchase Amount:   " + FormatCurrency(CreditCardHelpers.ParseXMLTag(strXmlResponse, "CreditPurchaseAmount", True)) + vbCrLf + _
                "Credit Return Count:      " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "CreditReturnCount", True) + vbCrLf + _
                "Credit Return Amount:     " + FormatCurrency(CreditCardHelpers.ParseXMLTag(strXmlResponse, "CreditReturnAmount", True)) + vbCrLf + _
                "Debit Purchase Count:     " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "DebitPurchaseCount", True) + vbCrLf + _
                "Debit Purchase Amount:    " + FormatCurrency(CreditCardHelpers.ParseXMLTag(strXmlResponse, "DebitPurchaseAmount", True)) + vbCrLf + _
                "Debit Return Count:       " + CreditCardHelpers.ParseXMLTag(strXmlResponse, "DebitReturnCount", True) + vbCrLf + _
                "Debit Return Amount:      " + FormatCurrency(CreditCardHelpers.ParseXMLTag(strXmlResponse, "DebitReturnAmount", True)) + vbCrLf
            Return strDescription
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

End Class
