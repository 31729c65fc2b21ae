' Builds the XML request strings sent to the payment device for sales, pre-auths, zero-auths,
' captures and adjustments, and also for voids, returns, voice authorizations, parameter downloads
' and pad resets. Each builder reads a DatacapRequest and wraps its fields in a TStream
' Transaction or Admin element, appending the shared tags from PosPackageIdTag, DCDirectMerchantId
' and SequenceNoTag. DCDirectXML branches on TranCode, TranType and the swipe and zero-auth flags,
' and it modifies the request object it is given. Failures are logged and end with Nothing instead
' of a request.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Partial Public Class DCDirectTransaction

#Region "DCDirectXML"
    ''' <summary>
    ''' Builds the main transaction request. The tag choices test the caller's original TranCode
    ''' values; only near the end are Sale, SaleByRecordNo, PreAuth and ZeroAuth renamed to their
    ''' EMV codes on the request itself. The caller's object therefore keeps the new code, and a
    ''' second call with it would take different branches. Example: an unswiped non-debit Sale with
    ''' InvoiceNo 15 and Purchase "1,000.00" gets RecordNumberRequested, PartialAuth, RefNo 15, an
    ''' AcctNo Prompt, the gratuity suggestions, Purchase 1000.00, CollectData and TranCode EMVSale.
    ''' </summary>
    Public Shared Function DCDirectXML(ByVal request As DatacapRequest, ByVal posStationId As String) As String
        ' showMessage is never changed, so the test operator id below depends only on whether a
        ' debugger is attached.
        Dim showMessage = True

        Try
            With request
                Dim requestXml As String = String.Empty

                ' A zero-auth sale sends its gratuity as the purchase amount and clears the
                ' gratuity, which changes both fields on the caller's request.
                If .IsZeroAuthSale Then
                    .AmountPurchase = .AmountGratuity
                    .AmountGratuity = "0"
                End If

                ' Thousands separators are removed so amounts reach the XML as plain numbers; for
                ' example, "1,250.00" becomes "1250.00".
                .AmountAuthorize = Replace(.AmountAuthorize, ",", String.Empty)
                .AmountPurchase = Replace(.AmountPurchase, ",", String.Empty)
                .AmountGratuity = Replace(.AmountGratuity, ",", String.Empty)

                requestXml = "<?xml version=""1.0""?>" & vbCrLf
                requestXml += "<TStream>" & vbCrLf
                requestXml += "<Transaction>" & vbCrLf
                requestXml += PosPackageIdTag(request.PosPackageId)
                requestXml += "<SecureDevice>CloudEMV2</SecureDevice>" & vbCrLf
                requestXml += "<LaneID>" & posStationId & "</LaneID>" & vbCrLf

                ' A new record number is requested only for non-debit, non-zero-auth transactions
                ' that are not captures or adjustments. Captures and adjustments send their
                ' existing RecordNumber further down instead.
                If Not .TranType = "Debit" AndAlso
               Not .IsZeroAuthSale AndAlso
               Not (.TranCode = "PreAuthCaptureByRecordNo" Or .TranCode = "AdjustByRecordNo" Or .TranCode = "PreAuthCapture") Then
                    requestXml += "<RecordNo>RecordNumberRequested</RecordNo>" & vbCrLf
                    requestXml += "<Frequency>OneTime</Frequency>" & vbCrLf
                End If

                requestXml += "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCrLf
                If Debugger.IsAttached And showMessage Then
                    requestXml += "<OperatorID>Test</OperatorID>" & vbCrLf
                Else
                    requestXml += "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf
                End If


                ' TranType is written only for the two ByRecordNo codes; every other transaction
                ' omits it.
                If .TranCode = "AdjustByRecordNo" Then
                    requestXml += "<TranType>" & .TranType & "</TranType>" & vbCrLf
                ElseIf .TranCode = "PreAuthCaptureByRecordNo" Then
                    requestXml += "<TranType>" & .TranType & "</TranType>" & vbCrLf
                End If
                requestXml += "<InvoiceNo>" & .InvoiceNo & "</InvoiceNo>" & vbCrLf

                ' Captures and adjustments with a non-blank RefNo reuse that reference. Everything
                ' else, including a capture whose RefNo is blank, allows partial approval unless
                ' it is a zero-auth sale, and uses a non-blank InvoiceNo as its RefNo.
                If ((.TranCode = "AdjustByRecordNo") Or (.TranCode = "PreAuthCaptureByRecordNo" Or .TranCode = "PreAuthCapture")) And Len(Trim(.RefNo)) > 0 Then
                    requestXml += "<RefNo>" & .RefNo & "</RefNo>" & vbCrLf
                Else
                    If Not .IsZeroAuthSale Then
                        requestXml += "<PartialAuth>Allow</PartialAuth>" & vbCrLf
                    End If

                    If Len(Trim(.InvoiceNo)) > 0 Then
                        requestXml += "<RefNo>" & .InvoiceNo & "</RefNo>" & vbCrLf
                    End If
                End If

                ' When the card has not been swiped, sales, zero-auths and pre-auths ask the
                ' device to prompt for the account.
                If Not .IsSwiped Then
                    If .TranCode = "Sale" Or .TranCode = "ZeroAuth" Or .TranCode = "PreAuth" Then
                        requestXml += "<Account>" & vbCrLf
                        requestXml += "<AcctNo>Prompt</AcctNo>" & vbCrLf
                        requestXml += "</Account>" & vbCrLf
                    End If
                End If

                If (.TranCode = "PreAuth") Or (.TranCode = "Sale") Then
                    ' GratuitySuggestionsTag is appended as it stands, so it must already be
                    ' well-formed XML with its own line breaks.
                    requestXml += .GratuitySuggestionsTag
                End If

                ' Regular transactions wrap their amounts in an Amount element: Purchase always,
                ' Authorize for pre-auths and captures, and Gratuity for PreAuthCaptureByRecordNo
                ' and AdjustByRecordNo. A zero-auth sale instead writes Purchase, its existing
                ' RecordNumber and Frequency without the wrapper.
                If Not .IsZeroAuthSale Then
                    requestXml += "   <Amount>" & vbCrLf
                    requestXml += "   <Purchase>" & .AmountPurchase & "</Purchase>" & vbCrLf
                    If (.TranCode = "PreAuth") Or (.TranCode = "PreAuthCaptureByRecordNo") Or (.TranCode = "PreAuthCapture") Then
                        requestXml += "   <Authorize>" & .AmountAuthorize & "</Authorize>" & vbCrLf
                    End If
                    If (.TranCode = "PreAuthCaptureByRecordNo") Or (.TranCode = "AdjustByRecordNo") Then
                        requestXml += "   <Gratuity>" & .AmountGratuity & "</Gratuity>" & vbCrLf
                    End If
                    requestXml += "</Amount>" & vbCrLf
                Else
                    requestXml += "<Purchase>" & .AmountPurchase & "</Purchase>" & vbCrLf
                    requestXml += "<RecordNo>" & .RecordNumber & "</RecordNo>" & vbCrLf
                    requestXml += "<Frequency>OneTime</Frequency>" & vbCrLf
                End If

                ' Captures and adjustments refer back to the earlier authorization through its
                ' record number, auth code, AcqRefData and ProcessData.
                If .TranCode = "PreAuthCaptureByRecordNo" Or .TranCode = "PreAuthCapture" Or .TranCode = "AdjustByRecordNo" Then
                    requestXml += "<RecordNo>" & .RecordNumber & "</RecordNo>" & vbCrLf
                    requestXml += "<Frequency>OneTime</Frequency>" & vbCrLf
                    requestXml += "<AuthCode>" & .AuthCode & "</AuthCode>" & vbCrLf
                    requestXml += "<AcqRefData>" & .AcqRefData & "</AcqRefData>" & vbCrLf
                    requestXml += "<ProcessData>" & .ProcessData & "</ProcessData>" & vbCrLf
                End If

                requestXml += "<TerminalName>STATION " & posStationId & "</TerminalName>" & vbCrLf

                ' The renaming happens after every branch above that tests the caller's codes and
                ' before the CollectData test, which checks the EMV names.
                Select Case .TranCode
                    Case "Sale", "SaleByRecordNo"
                        .TranCode = "EMVSale"
                    Case "PreAuth"
                        .TranCode = "EMVPreAuth"
                    Case "ZeroAuth"
                        .TranCode = "EMVZeroAuth"
                End Select

                requestXml += SequenceNoTag(request.SequenceNo)

                ' Only sales (including SaleByRecordNo) and zero-auths ask the device to collect
                ' the cardholder name.
                If .TranCode = "EMVSale" Or .TranCode = "EMVZeroAuth" Then
                    requestXml += "<CollectData>CardholderName</CollectData>" & vbCrLf
                End If

                requestXml += "<TranCode>" & .TranCode & "</TranCode>" & vbCrLf
                requestXml += "</Transaction>" & vbCrLf
                requestXml += "</TStream>" & vbCrLf

                Return requestXml

            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a credit void of an earlier transaction by record number. It uses the request's
    ''' TranCode as given, and TerminalId for both LaneID and TerminalName. The request is written
    ''' to the credit card log before it is returned; on an exception the error is logged and the
    ''' function ends with Nothing.
    ''' </summary>
    Public Shared Function DCDirectVoidByRecordNumberXml(ByVal request As DatacapRequest) As String
        Try
            Dim requestXml As String = String.Empty
            With request
                requestXml = "<?xml version=""1.0""?>" & vbCr
                requestXml += "<TStream>" & vbCr
                requestXml += "<Transaction>"
                requestXml += PosPackageIdTag(request.PosPackageId)
                requestXml += "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr
                requestXml += "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr
                requestXml += "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf
                requestXml += "<LaneID>" & request.TerminalId & "</LaneID>" & vbCrLf
                requestXml += "<TranType>Credit</TranType>" & vbCr
                requestXml += "<TranCode>" & .TranCode.ToString & "</TranCode>" & vbCr
                requestXml += "<RecordNo>" & .RecordNumber.ToString & "</RecordNo>" & vbCr
                requestXml += "<Frequency>OneTime</Frequency>" & vbCrLf
                requestXml += "<InvoiceNo>" & .InvoiceNo & "</InvoiceNo>" & vbCr

                If Len(Trim(.RefNo)) > 0 Then
                    requestXml += "<RefNo>" & .RefNo & "</RefNo>" & vbCr
                End If

                requestXml += "<Amount>"
                ' The voided amount is purchase plus gratuity, rounded to two places by
                ' FormatNumber, which follows the current culture; for example, 20 and 3.5 give
                ' "23.50". A non-numeric amount makes CDbl throw.
                requestXml += "<Purchase>" & FormatNumber(CDbl(.AmountPurchase) + CDbl(.AmountGratuity), 2) & "</Purchase>"
                requestXml += "</Amount>" & vbCr
                requestXml += "<AuthCode>" & .AuthCode.ToString & "</AuthCode>" & vbCr
                requestXml += "<AcqRefData>" & .AcqRefData.ToString & "</AcqRefData>" & vbCrLf
                requestXml += "<ProcessData>" & .ProcessData.ToString & "</ProcessData>" & vbCrLf
                ' AuthCode and AcqRefData are sent both at the top level and again inside
                ' TranInfo.
                requestXml += "<TranInfo>" & vbCrLf
                requestXml &= "   <AuthCode>" & .AuthCode & "</AuthCode>" & vbCrLf
                requestXml &= "   <AcqRefData>" & .AcqRefData & "</AcqRefData>" & vbCrLf
                requestXml += "</TranInfo>" & vbCrLf
                requestXml += "<TerminalName>" & request.TerminalId & "</TerminalName>" & vbCrLf
                requestXml += SequenceNoTag(request.SequenceNo)
                requestXml += "</Transaction>" & vbCr
                requestXml += "</TStream>" & vbCr
                CreditCardsLog.WriteCCLog("***DATACAP REQUEST START:" & vbNewLine & requestXml)
                Return requestXml
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds an EMVReturn whatever TranCode the request holds; it requests a new record number and
    ''' takes the account from the secure device. The invoice number doubles as RefNo, and the
    ''' purchase is formatted to two places.
    ''' </summary>
    Public Shared Function DCDirectReturnByRecordNumberXml(ByVal request As DatacapRequest, ByVal posStationId As Integer) As String
        Try
            Dim requestXml As String = String.Empty
            With request
                requestXml = "<?xml version=""1.0""?>" & vbCr
                requestXml += "<TStream>" & vbCr
                requestXml += "<Transaction>"
                requestXml += PosPackageIdTag(request.PosPackageId)
                requestXml += "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr
                requestXml += "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr
                requestXml += "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf
                requestXml += "<LaneID>" & posStationId & "</LaneID>" & vbCrLf

                requestXml += "<TranCode>EMVReturn</TranCode>" & vbCr

                requestXml += SequenceNoTag(request.SequenceNo)

                requestXml += "<RecordNo>RecordNumberRequested</RecordNo>" & vbCrLf
                requestXml += "<Frequency>OneTime</Frequency>" & vbCrLf
                requestXml += "<InvoiceNo>" & .InvoiceNo & "</InvoiceNo>" & vbCr
                requestXml += "<RefNo>" & .InvoiceNo & "</RefNo>" & vbCr
                requestXml += "<Amount><Purchase>" & FormatNumber(CDbl(.AmountPurchase), 2) & "</Purchase></Amount>" & vbCr
                requestXml += "<Account>" & vbCr
                requestXml += "<AcctNo>SecureDevice</AcctNo>" & vbCr
                requestXml += "</Account>" & vbCr
                ' The auth code is left out only when the caller's TranCode is ReturnByRecordNo.
                If .TranCode <> "ReturnByRecordNo" Then
                    requestXml += "<AuthCode>" & .AuthCode.ToString & "</AuthCode>" & vbCr
                End If

                requestXml += "<TerminalName>STATION " & posStationId & "</TerminalName>" & vbCrLf
                requestXml += "</Transaction>" & vbCr
                requestXml += "</TStream>" & vbCr

                Return requestXml
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds an Admin EMVParamDownload request that carries only merchant, package, operator and
    ''' sequence data, with no lane or amounts.
    ''' </summary>
    Public Shared Function DCDirectEMVParamDownloadXml(ByVal request As DatacapRequest) As String
        Try
            Dim strRequest As String = String.Empty
            With request
                Dim strXml As String = "<?xml version=""1.0""?>" & vbCr +
                                      "<TStream>" & vbCr +
                                      "<Admin>" +
         "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr +
                                      PosPackageIdTag(request.PosPackageId) +
                     "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr +
                     "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf +
                     "<TranCode>EMVParamDownload</TranCode>" & vbCr +
                     SequenceNoTag(request.SequenceNo) +
                     "</Admin>" & vbCr +
                     "</TStream>" & vbCr

                Return strXml
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds an EMVVoiceAuth request. Only the operator, the auth code and the station number come
    ''' from the arguments; the invoice, reference and purchase values are literals written into the
    ''' string.
    ''' </summary>
    Public Shared Function DCDirectVoiceAuthXml(ByVal request As DatacapRequest, ByVal posStationId As Integer) As String
        Try
            Dim strRequest As String = String.Empty
            With request

                Dim strXml As String = "<?xml version=""1.0""?>" & vbCr +
                                    "<TStream>" & vbCr +
                            "<Transaction>" +
                                        PosPackageIdTag(request.PosPackageId) +
                                             "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr +
                                        "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr +
                                        "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf +
                            "<LaneID>" & posStationId & "</LaneID>" & vbCrLf +
                                        "<TranCode>EMVVoiceAuth</TranCode>" & vbCr +
                                        SequenceNoTag(request.SequenceNo) +
                                             "<RecordNo>RecordNumberRequested</RecordNo>" & vbCrLf +
                                             "<Frequency>OneTime</Frequency>" & vbCrLf +
                                             "<InvoiceNo>15</InvoiceNo>" & vbCr +
                                             "<RefNo>15</RefNo>" & vbCr +
                                                   "<Amount><Purchase>33.00</Purchase></Amount>" & vbCr +
                            "<Account>" & vbCr +
                                             "<AcctNo>Prompt</AcctNo>" & vbCr +
                            "</Account>" & vbCr +
                                             "<AuthCode>" & .AuthCode.ToString & "</AuthCode>" & vbCr +
                                        "<TerminalName>STATION " & posStationId & "</TerminalName>" & vbCrLf +
                                          "</Transaction>" & vbCr +
                                        "</TStream>" & vbCr

                Return strXml
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds an EMVPadReset transaction that carries only merchant, package, operator and sequence
    ''' data.
    ''' </summary>
    Public Shared Function DCDirectEMVPadResetXml(ByVal request As DatacapRequest) As String
        Try
            Dim strRequest As String = String.Empty
            With request
                Dim strXml As String = "<?xml version=""1.0""?>" & vbCr +
                        "<TStream>" & vbCr +
                        "<Transaction>" +
                             "<MerchantID>" & DCDirectMerchantId() & "</MerchantID>" & vbCr +
                             PosPackageIdTag(request.PosPackageId) +
                             "<SecureDevice>CloudEMV2</SecureDevice>" & vbCr +
                             "<OperatorID>" & .OperatorID & "</OperatorID>" & vbCrLf +
                             "<TranCode>EMVPadReset</TranCode>" & vbCr +
                             SequenceNoTag(request.SequenceNo) +
                             "</Transaction>" & vbCr +
                             "</TStream>" & vbCr

                Return strXml
            End With
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region

End Class
