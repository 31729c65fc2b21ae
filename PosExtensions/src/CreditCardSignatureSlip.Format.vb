' Builds the printable text of card signature slips for an order. PrintCreditCardSignatureSlip
' loads the order's card transactions and fills blank fields from the original transaction. For
' each one it either reformats the processor's own voucher (Credomatic) or calls
' FormatSignatureSlip. FormatSignatureSlip hands EMV and tablet responses to
' FormatSignatureSlipEMV and otherwise lays out labelled fields itself. Both layouts share
' PrintHeader, CenterRcptLine, strTransactionType and PrintFooter, so top lines, centred titles
' and the copy label match. Each helper catches its own exceptions, logs them and returns an empty
' or unchanged string, so one bad field does not stop the slip.
Imports LormeTia
Imports LormeTia.Common
Imports LormeTia.Enums
Imports LormeTia.MiscellaneousWrappers
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Utilities

Partial Public Class CreditCardSignatureSlip

    ''' <summary>
    ''' Wraps one line in the printer's escape sequences for centred, emphasised output, choosing
    ''' the set by the current receipt printer mode. Any other mode returns an empty string, so the
    ''' text itself is dropped. Each branch ends the line with a line feed, which is why callers can
    ''' append several centred lines back to back without their own separators.
    ''' </summary>
    Private Shared Function CenterRcptLine(tmpStr As String) As String
        Try
            Dim strReturn As String = String.Empty
            If ReceiptPrinter.ReceiptPrinterMode() = ePrinterMode.Epson_Legacy Then
                strReturn = Chr(27) & "a" & Chr(1) 'center text
                strReturn &= Chr(27) & "!" & Chr(0) 'double high (1 sets all printed text to be double high, 0 resets)
                strReturn &= Chr(29) & "b" & Chr(1) 'reverse print
                strReturn &= Chr(27) & "E" & Chr(1) 'bold on
                ' Left runs before Trim, so only the first 42 characters survive and spaces at
                ' their ends are then removed; a 50-character title loses its last 8 characters.
                strReturn &= Trim(Left(tmpStr, 42)) & Chr(10) 'print the text
                strReturn &= Chr(27) & "a" & Chr(0) 'reset alignment to left
                strReturn &= Chr(27) & "!" & Chr(0) 'reset double high to 0
            ElseIf ReceiptPrinter.ReceiptPrinterMode() = ePrinterMode.Epson_Generic Then
                ' The generic branch sends its own opening and closing sequences around the text
                ' and does not trim it, so leading or trailing spaces in a setting value reach the
                ' printer.
                strReturn = Chr(27) & Chr(29) & "a" & Chr(49)
                strReturn &= Left(tmpStr, 42)
                strReturn &= Chr(10)
                strReturn &= Chr(27) & Chr(29) & "a" & Chr(48)
            End If
            Return strReturn
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The Credomatic voucher arrives as one run of text; this breaks it into lines by inserting a
    ''' CRLF before each known field keyword. Each Replace works on the previous one's output and
    ''' matches every occurrence, including inside longer words, so a keyword that appears twice
    ''' breaks the line at both places.
    ''' </summary>
    Private Shared Function CredomaticInsertLineFeeds(voucher As String) As String
        Try
            Dim voucherWithLineFeeds As String
            voucherWithLineFeeds = voucher.Replace(
                "CSP", vbCrLf + "CSP").Replace(
                "COMERCIO", vbCrLf + "COMERCIO").Replace(
                "Terminald", vbCrLf + "Terminald").Replace(
                "***  ", vbCrLf + "  ").Replace(
                "Mac", vbCrLf + "Mac").Replace(
                "AUTH", vbCrLf + "AUTH").Replace(
                "FACT", vbCrLf + "FACT").Replace(
                "REF:", vbCrLf + "REF:").Replace(
                "FECHA", vbCrLf + "FECHA").Replace(
                "TOTAL", vbCrLf + "TOTAL").Replace(
                "FIRMA", vbCrLf + "FIRMA").Replace(
                "___________________", vbCrLf + "___________________" + vbCrLf).Replace(
                "", "").Replace(
                "", "")

            ' Two trailing line feeds leave space between the voucher and the print tags the
            ' caller appends after it.
            Return voucherWithLineFeeds & vbLf & vbLf

        Catch ex As Exception
            WriteErrorLog(ex)
            ' On failure the voucher is returned without breaks rather than lost, so the slip
            ' still prints, as one long run.
            Return voucher
        End Try
    End Function
    ''' <summary>
    ''' Extracts the printTags element and turns its string elements into lines: openers are deleted
    ''' and each closer becomes a CRLF. For example,
    ''' &lt;string&gt;A&lt;/string&gt;&lt;string&gt;B&lt;/string&gt; becomes A and B on separate
    ''' lines.
    ''' </summary>
    Private Shared Function CredomaticPrintTags(XMLResponse As String) As String
        Try
            Return CreditCardHelpers.ParseXMLTag(XMLResponse, "printTags", False).Replace("<string>", "").Replace("</string>", vbCrLf)
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Returning the whole response on error means the raw XML prints under the voucher
            ' instead of nothing.
            Return XMLResponse
        End Try
    End Function
    ''' <summary>
    ''' Turns a Datacap PrintData block into plain text by deleting its numbered line tags from
    ''' Line1 through Line50; tags numbered above 50 are left in the text. Opening tags are matched
    ''' only with their trailing dot, so an opener without the dot stays.
    ''' </summary>
    Private Shared Function EMVSignatureSlip(PrintData As String) As String
        Try
            Dim strBuild As String = String.Empty
            Dim strLineIdentifier As String = String.Empty
            Dim strLineIdentifierEndTag As String = String.Empty
            strBuild = PrintData
            For i As Int32 = 1 To 50
                strLineIdentifier = "<Line" & i.ToString & ">."
                strLineIdentifierEndTag = "</Line" & i.ToString & ">"
                ' This must run before the plain tag removal below: once the tag alone was gone,
                ' the two tabs in front of it could no longer be matched and would stay in the
                ' line.
                strBuild = strBuild.Replace(vbTab & vbTab & strLineIdentifier, String.Empty) 'here we are clearing the leading tabs off each line of the voucher
                strBuild = strBuild.Replace(strLineIdentifier, String.Empty) 'removing the <Line1>. like XML tags of the PrintData section, "<Line2>" etc
                strBuild = strBuild.Replace(strLineIdentifierEndTag, String.Empty) 'removing the </Line1> like XML tags at the ends of lines
            Next
            ' Trim drops whitespace left at both ends of the whole block once the first and last
            ' tags are gone.
            Return Trim(strBuild)
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Swaps the two parts around the first slash, so AAA/BBB prints as BBB AAA. Parts after a
    ''' second slash are dropped, and a name without a slash is returned as is.
    ''' </summary>
    Private Shared Function FormatCardMemberName(cardMember As String) As String
        Try
            If cardMember.Contains("/") Then
                Dim parsedCardMember As String()
                parsedCardMember = Split(cardMember, "/")
                Return parsedCardMember(1).ToString & " " & parsedCardMember(0).ToString
            Else
                Return cardMember
            End If
        Catch ex As Exception
            ' A null name makes Contains throw; the handler logs it and returns the same null
            ' value.
            WriteErrorLog(ex)
            Return cardMember
        End Try
    End Function
    ''' <summary>
    ''' Scans tags Line1 to Line50 in order and returns the first line whose text contains TOTAL,
    ''' matched case-sensitively. It returns an empty string when no line matches, which
    ''' FormatSignatureSlipEMV treats as nothing to replace. On a match the tag is parsed a second
    ''' time to take its text.
    ''' </summary>
    Private Shared Function GetTotalAmountTextEMV(printData As String) As String
        Try
            Dim strReturn As String = String.Empty
            For i As Int32 = 1 To 50
                If InStr(CreditCardHelpers.ParseXMLTag(printData, "Line" & i.ToString, True), "TOTAL") > 0 Then
                    strReturn = CreditCardHelpers.ParseXMLTag(printData, "Line" & i.ToString, True)
                    ' A single leading dot is removed, e.g. .TOTAL 10.00 becomes TOTAL 10.00; a
                    ' line without one is returned unchanged.
                    If Left(strReturn, 1) = "." Then
                        strReturn = Right(strReturn, Len(strReturn) - 1)
                    End If
                    ' Exit For keeps the first match, so a later line that also mentions TOTAL is
                    ' ignored.
                    Exit For
                End If
            Next
            Return strReturn
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the end of a slip: optional gratuity suggestions, the configured bottom lines for
    ''' non-EMV slips, and the copy label. Any slip type other than CustomerCopy is labelled
    ''' MERCHANT COPY.
    ''' </summary>
    Private Shared Function PrintFooter(amountToCharge As Double, gratuityLineVisible As Boolean, emv As Boolean, _cSettings As CreditCardSignatureSlipSettings, _rSettings As ReceiptPrinterSettings, _signatureSlipType As eSignatureSlipType) As String
        Try

            Dim StrBuild As String = String.Empty
            Dim slipNameString As String = If(_signatureSlipType = eSignatureSlipType.CustomerCopy, "CUSTOMER COPY", "MERCHANT COPY")

            ' Suggestions are skipped on merchant copies and are computed from amountToCharge,
            ' which the formatters leave at 0 unless they printed blank gratuity lines. Without
            ' suggestions a single line feed takes their place.
            If _cSettings.SignatureSlipPrintGratuitySuggestions AndAlso Not _signatureSlipType = eSignatureSlipType.MerchantCopy Then
                StrBuild &= ReceiptPrinter.GratuitySuggestions(amountToCharge, New CustomerReceiptInfo With {.PrinterSettings = _rSettings, .SplitEvenCount = 1}) & vbLf
            Else
                StrBuild &= vbLf
            End If

            ' The bottom lines and the extra spacing belong only to non-EMV slips; EMV slips get
            ' just the copy label ending in CRLF.
            If Not emv Then
                'disclaimer lines would print here
                If _signatureSlipType <> eSignatureSlipType.MerchantCopy Then
                    '**********************************************DISCLAIMER**********************************************
                    StrBuild &= If(Len(
                    Trim(_cSettings.SignatureSlipBottomLine1)
                    ) > 0, ReceiptPrinter.PrintStoreInfo(Trim(_cSettings.SignatureSlipBottomLine1)), String.Empty)
                    StrBuild &= If(Len(
                    Trim(_cSettings.SignatureSlipBottomLine2)
                    ) > 0, ReceiptPrinter.PrintStoreInfo(Trim(_cSettings.SignatureSlipBottomLine2)), String.Empty)
                    StrBuild &= If(Len(
                    Trim(_cSettings.SignatureSlipBottomLine3)
                    ) > 0, ReceiptPrinter.PrintStoreInfo(Trim(_cSettings.SignatureSlipBottomLine3)), String.Empty)
                    StrBuild &= If(Len(
                    Trim(_cSettings.SignatureSlipBottomLine4)
                    ) > 0, ReceiptPrinter.PrintStoreInfo(Trim(_cSettings.SignatureSlipBottomLine4)), String.Empty)
                    StrBuild &= If(Len(
                    Trim(_cSettings.SignatureSlipBottomLine5)
                    ) > 0, ReceiptPrinter.PrintStoreInfo(Trim(_cSettings.SignatureSlipBottomLine5)), String.Empty)
                    '***********************************************************************************************************
                End If

                ' The line feeds before the label separate it from the bottom lines or suggestions
                ' above it.
                StrBuild &= ReceiptPrinter.PrintStoreInfo(Chr(10) & vbLf & slipNameString) & vbLf
            Else
                StrBuild &= ReceiptPrinter.PrintStoreInfo(slipNameString) & vbCrLf
            End If


            Return StrBuild

        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Starts a slip with an optional logo command and the five configured top lines. The logo
    ''' command is chosen by printer mode and left out for any other mode. Each top line is trimmed
    ''' and printed through ReceiptPrinter.PrintStoreInfo only when it is not blank, so unused
    ''' settings add nothing.
    ''' </summary>
    Private Shared Function PrintHeader(transaction As String, settings As CreditCardSignatureSlipSettings) As String
        Try
            Dim strReturn As String = String.Empty
            If settings.SignatureSlipPrintBitmapLogo Then
                If ReceiptPrinter.ReceiptPrinterMode() = ePrinterMode.Epson_Legacy Then
                    strReturn &= ChrW(27) & "U" & ChrW(1) & ChrW(28)
                    strReturn &= "p" & ChrW(1) & ChrW(0) & ChrW(10)
                ElseIf ReceiptPrinter.ReceiptPrinterMode() = ePrinterMode.Epson_Generic Then
                    strReturn &= ChrW(27) & ChrW(28) & ChrW(112) & ChrW(1) & ChrW(0) & ChrW(10)
                End If
            End If
            strReturn &= If(Len(Trim(settings.SignatureSlipTopLine1)) > 0, ReceiptPrinter.PrintStoreInfo(Trim(settings.SignatureSlipTopLine1)), String.Empty)
            strReturn &= If(Len(Trim(settings.SignatureSlipTopLine2)) > 0, ReceiptPrinter.PrintStoreInfo(Trim(settings.SignatureSlipTopLine2)), String.Empty)
            strReturn &= If(Len(Trim(settings.SignatureSlipTopLine3)) > 0, ReceiptPrinter.PrintStoreInfo(Trim(settings.SignatureSlipTopLine3)), String.Empty)
            strReturn &= If(Len(Trim(settings.SignatureSlipTopLine4)) > 0, ReceiptPrinter.PrintStoreInfo(Trim(settings.SignatureSlipTopLine4)), String.Empty)
            strReturn &= If(Len(Trim(settings.SignatureSlipTopLine5)) > 0, ReceiptPrinter.PrintStoreInfo(Trim(settings.SignatureSlipTopLine5)), String.Empty)
            Return strReturn
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Formats the signature slips of the order's card transactions.
    ''' When not a reprint, the slip is added once per configured copy and saved with the order.
    ''' </summary>
    ''' <param name="orderId">The order number.</param>
    ''' <returns>The formatted signature slips.</returns>
    Public Shared Async Function PrintCreditCardSignatureSlip(orderId As Int32, reprint As Boolean, transactionId As Int32, _cSettings As CreditCardSignatureSlipSettings, _rSettings As ReceiptPrinterSettings, _signatureSlipType As eSignatureSlipType, isTablet As Boolean) As Task(Of IEnumerable(Of String))
        Try

            ' Collects one entry per printed copy, in the order the transactions are loaded.
            Dim formattedSignatureSlips As List(Of String) = New List(Of String)

            Dim transactionTypeId As Integer = 0
            Dim transactionType As String
            Dim result As String = String.Empty
            Dim txAuthNo As String = String.Empty
            Dim txReference As String = String.Empty
            Dim txSeqNo As String = String.Empty
            Dim txReadType As String = String.Empty
            Dim txCardIssuer As String = String.Empty
            Dim txCardMember As String = String.Empty
            Dim txAmount As String = String.Empty
            Dim txGratuity As String = String.Empty
            Dim txDateStamp As String = String.Empty
            Dim txCard4 As String = String.Empty
            Dim txTicketNo As String = String.Empty
            Dim seatingChartId As Int32 = 0
            Dim barTabId As Int32
            Dim txFollowOn As String = String.Empty
            Dim txIdentifier As String = String.Empty
            Dim isVoid As Boolean
            Dim xmlResponse As String = String.Empty
            Dim cashBack As Double
            ' orderId and transactionId go to the lookup together; transactionId is then
            ' reassigned inside the loop to each loaded transaction's own id.
            Dim dbCreditCardTransactions As IEnumerable(Of CreditCardTransaction) = Await CreditCards.GetCreditCardTransactions(orderId, transactionId)


            For Each detail As CreditCardTransaction In dbCreditCardTransactions

                transactionId = detail.TransactionId
                barTabId = IntOrDefault(detail.BarTabId, 0)
                txIdentifier = CStr(detail.TransactionId)

                result = StringOrDefault(detail.TxResult, "")
                txSeqNo = StringOrDefault(detail.TxSeqNo, "")

                ' TroutD is the key used below to fetch fields from the original transaction when
                ' this record's own are missing; a missing value becomes 0.
                txFollowOn = CStr(IntOrDefault(detail.TroutD, 0))
                txTicketNo = CStr(IntOrDefault(detail.TicketId, 0))
                txReadType = If(detail.Swiped, "SWIPED", "HAND KEYED")

                ' Reference, auth number, card issuer and last four digits follow the same rule.
                ' The record's own value is used when it is non-empty and not just spaces;
                ' otherwise the value stored on the original transaction found through txFollowOn
                ' is used.
                If StringOrDefault(detail.TxReference, String.Empty).Length > 0 Then
                    If Trim(detail.TxReference) <> String.Empty Then
                        txReference = detail.TxReference
                    Else
                        txReference = Await CreditCards.GetOriginalCardData(txFollowOn, "TxReference")
                    End If
                Else
                    txReference = Await CreditCards.GetOriginalCardData(txFollowOn, "TxReference")
                End If

                If StringOrDefault(detail.TxAuthNo, String.Empty).Length > 0 Then
                    If Trim(detail.TxAuthNo) <> String.Empty Then
                        txAuthNo = detail.TxAuthNo
                    Else
                        txAuthNo = Await CreditCards.GetOriginalCardData(txFollowOn, "TxAuthNo")
                    End If
                Else
                    txAuthNo = Await CreditCards.GetOriginalCardData(txFollowOn, "TxAuthNo")
                End If

                If StringOrDefault(detail.CardIssuer, String.Empty).Length > 0 Then
                    ' The issuer also falls back when it reads UNKN in any letter case, so a
                    ' follow-on record shows the issuer recorded on the original.
                    If Trim(detail.CardIssuer) <> String.Empty And Trim(detail.CardIssuer).ToUpper <> "UNKN" Then
                        txCardIssuer = detail.CardIssuer
                    Else
                        txCardIssuer = Await CreditCards.GetOriginalCardData(txFollowOn, "CardIssuer")
                    End If
                Else
                    txCardIssuer = Await CreditCards.GetOriginalCardData(txFollowOn, "CardIssuer")
                End If

                ' Unlike the other card fields, a missing cardholder name stays empty instead of
                ' being fetched from the original, and FormatSignatureSlip then leaves out the
                ' CARDHOLDER line.
                If StringOrDefault(detail.CardMember, String.Empty).Length > 0 Then
                    If Trim(detail.CardMember) <> String.Empty Then
                        txCardMember = detail.CardMember
                    Else
                        txCardMember = String.Empty
                    End If
                Else
                    txCardMember = String.Empty
                End If

                ' For a bar tab the amount is the tab's order total, computed with the VAT
                ' setting, rather than this transaction's amount.
                txAmount = If(detail.BarTabId = 0, detail.TxAmount, Await OrderEntry.GetOrderTotalByBarTabId(detail.BarTabId, _cSettings.VatTax))
                txGratuity = detail.Gratuity

                If StringOrDefault(detail.Card4, String.Empty).Length > 0 Then
                    If Trim(detail.Card4) <> String.Empty Then
                        txCard4 = detail.Card4
                    Else
                        txCard4 = Await CreditCards.GetOriginalCardData(txFollowOn, "Card4")
                    End If
                Else
                    txCard4 = Await CreditCards.GetOriginalCardData(txFollowOn, "Card4")
                End If

                transactionType = detail.TransactionTypeId

                ' Now() is passed as the fallback, so a record without a time stamp prints the
                ' moment the slip is built.
                txDateStamp = DateOrDefault(detail.TimeDateStamp, Now())

                ' The seating chart id is looked up from the ticket and becomes tableId, which
                ' drives the TABLE line.
                seatingChartId = Await TempRoutinesNeedToUpdate.GetSeatingChartId(detail.TicketId)

                isVoid = detail.Void

                xmlResponse = StringOrDefault(detail.XMLResponse, String.Empty)

                Dim docHeaderGuidString As String = "Signature Slip " & transactionId
                Select Case _signatureSlipType
                    Case eSignatureSlipType.CustomerCopy
                        docHeaderGuidString &= " - Customer Copy"
                    Case eSignatureSlipType.MerchantCopy
                        docHeaderGuidString &= " - Merchant Copy"
                End Select

                Dim formattedSignatureSlip As String

                ' Credomatic responses carry a ready-made voucher, so that path ignores the slip
                ' settings and prints the voucher followed by its print tags. Every other
                ' processor goes through FormatSignatureSlip.
                If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccCredomatic Then

                    formattedSignatureSlip = CreditCardHelpers.ParseXMLTag(xmlResponse, "voucher", False)
                    formattedSignatureSlip = CredomaticInsertLineFeeds(formattedSignatureSlip) & vbCrLf & CredomaticPrintTags(xmlResponse)

                Else
                    ' Ticket number, amount and last four digits are strings here but numeric
                    ' parameters there, so they are converted on the call. A value that cannot
                    ' convert throws inside this method and ends in the error entry below.
                    formattedSignatureSlip = Await FormatSignatureSlip(transactionId,
                                        transactionTypeId,
                                        transactionType,
                                        result,
                                        txAuthNo,
                                        txReference,
                                        txSeqNo,
                                        txTicketNo,
                                        txReadType,
                                        txCardIssuer,
                                        txCardMember,
                                        txAmount,
                                        txGratuity,
                                        txDateStamp,
                                        txCard4,
                                        barTabId,
                                        seatingChartId,
                                        txIdentifier,
                                        isVoid,
                                        cashBack,
                                        xmlResponse,
                                        _cSettings,
                                        _rSettings,
                                        _signatureSlipType,
                                        isTablet
                                        )
                End If

                ' A first print adds PCCPrintCopies() + 1 entries because the loop bounds are
                ' inclusive, e.g. a setting of 1 yields two copies. It also stores the slip once
                ' with the order; a reprint adds a single copy and stores nothing.
                If reprint = False Then

                    For iterator As Int32 = 0 To CreditCardHelpers.PCCPrintCopies()
                        formattedSignatureSlips.Add(formattedSignatureSlip)
                    Next
                    Await CreditCards.SaveSignatureSlip(orderId, formattedSignatureSlip)
                Else
                    formattedSignatureSlips.Add(formattedSignatureSlip)
                End If

                ' A first print returns after the first loaded transaction, so only its slips come
                ' back; reprints keep looping and return the slips of every loaded transaction.
                If Not reprint Then
                    Return formattedSignatureSlips
                End If

            Next

            ' Reached with an empty list when no transactions were loaded, or after a reprint has
            ' gone through all of them.
            Return formattedSignatureSlips
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On failure a single entry carrying the exception message is returned, so the caller
            ' prints an error slip rather than nothing.
            Return New List(Of String)({"signature slip error" & vbCrLf & vbCrLf & ex.Message})
        End Try
    End Function

    ''' <summary>
    ''' Lays out a standard slip from the slip settings, each field under an 18-character label
    ''' column, or hands the work to the EMV layout. Each printed field has its own on/off setting,
    ''' and the amount block depends on the transaction type code.
    ''' </summary>
    Private Shared Async Function FormatSignatureSlip(transactionId As Int32,
                                               txFollowOn As Int32,
                                               transactionType As String,
                                               txResult As String,
                                               txAuthNo As String,
                                               txReference As String,
                                               txSeqNo As String,
                                               txTicketNo As Int32,
                                               txReadType As String,
                                               txCardIssuer As String,
                                               txCardMember As String,
                                               txAmount As Double,
                                               txGratuity As String,
                                               txDateStamp As String,
                                               txCard4 As Int32,
                                               barTabId As Int32,
                                               tableId As Int32,
                                               txIdentifier As String,
                                               isVoid As Boolean,
                                               cashBack As Double,
                                               xmlResponse As String,
                                               signatureSlipSettings As CreditCardSignatureSlipSettings,
                                               receiptPrinterSettings As ReceiptPrinterSettings,
                                               signatureSlipType As eSignatureSlipType,
                                               isTablet As Boolean) As Task(Of String)
        Try
            Dim StrBuild As String = String.Empty

            ' DatacapIntegrationType always returns Classic_Web_Service_Format, so the first group
            ' is always true. The EMV layout is therefore chosen when isTablet is set or the
            ' response has a non-empty PrintData tag.
            If (isTablet Or DatacapIntegrationType() = eDatacapIntegrationType.Classic_Web_Service_Format) AndAlso (isTablet Or Len(CreditCardHelpers.ParseXMLTag(xmlResponse, "PrintData", True)) > 0) Then
                Return Await FormatSignatureSlipEMV(transactionId,
                                                    txFollowOn,
                                                    transactionType,
                                                    txResult,
                                                    txAuthNo,
                                                    txReference,
                                                    txSeqNo,
                                                    txTicketNo,
                                                    txReadType,
                                                    txCardIssuer,
                                                    txCardMember,
                                                    txAmount,
                                                    txGratuity,
                                                    txDateStamp,
                                                    txCard4,
                                                    barTabId,
                                                    tableId,
                                                    txIdentifier,
                                                    isVoid,
                                                    cashBack,
                                                    xmlResponse,
                                                    signatureSlipSettings,
                                                    receiptPrinterSettings,
                                                    signatureSlipType,
                                                    isTablet)
            End If

            ' The string code is converted to the Integer parameter, so "1" maps to CREDIT CARD
            ' SALE; codes not listed give an empty title.
            Dim strTransactType As String = strTransactionType(transactionType)

            ' A voided transaction prints VOIDED as its result, whatever result text was stored.
            If isVoid Then
                txResult = "VOIDED"
            End If

            Dim cSettings As CreditCardSignatureSlipSettings = signatureSlipSettings
            Dim processingFeeNumber As Double = cSettings.SignatureSlipProcessingFee
            Dim processingFeeName As String = Left(cSettings.SignatureSlipFeeDescription, 15)
            ' The signature line is suppressed only when a minimum is set and the amount does not
            ' exceed it. With a minimum of 25, an amount of 20 prints no signature line and 30
            ' does; a minimum of 0 always prints it.
            Dim booleanWouldPrintSignatureLine As Boolean = If(cSettings.SignatureLineMinimum > 0 And txAmount <= cSettings.SignatureLineMinimum, False, True)

            Dim chargeAmount As Double
            Dim gratuityLineVisible As Boolean = False
            Dim disclaimer1 As String = String.Empty
            Dim disclaimer2 As String = String.Empty
            Dim disclaimer3 As String = String.Empty
            Dim disclaimer4 As String = String.Empty
            StrBuild = String.Empty
            Dim Text As String = String.Empty

            Dim isVoidedText As Boolean = isVoid

            StrBuild &= vbCrLf & PrintHeader(strTransactType, signatureSlipSettings)

            If Not isVoid Then
                ' The title is centred; a void gets VOID in front, e.g. VOID CREDIT CARD SALE.
                If cSettings.SignatureSlipPrintTransactionType Then StrBuild &= vbCrLf & CenterRcptLine(strTransactType) & vbCr
            Else
                If cSettings.SignatureSlipPrintTransactionType Then StrBuild &= vbCrLf & CenterRcptLine("VOID " & strTransactType.ToString) & vbCr
            End If

            If cSettings.SignatureSlipPrintTransactionId Then StrBuild &= vbCrLf & "POS TRANS ID:     " & transactionId
            If cSettings.SignatureSlipPrintResult Then StrBuild &= vbCrLf & "RESULT:           " & txResult
            ' txDateStamp must be readable by CDate. The date prints with the full month name,
            ' two-digit day and four-digit year, and the time in 12-hour form with AM or PM.
            If cSettings.SignatureSlipPrintDate Then StrBuild &= vbCrLf & "DATE:             " & CDate(txDateStamp).ToString("MMMM dd, yyyy").ToString
            If cSettings.SignatureSlipPrintTime Then StrBuild &= vbCrLf & "TIME:             " & CDate(txDateStamp).ToString("h:mm tt").ToString
            If cSettings.SignatureSlipPrintAuthNumber Then StrBuild &= vbCrLf & "AUTHORIZATION:    " & txAuthNo
            If cSettings.SignatureSlipPrintReferenceNumber Then StrBuild &= vbCrLf & "REFERENCE:        " & txReference
            If cSettings.SignatureSlipPrintSequenceNumber Then StrBuild &= vbCrLf & "SEQ ID:           " & txSeqNo

            ' Server and cashier are both looked up from the transaction id, the Boolean choosing
            ' which user id, and shown through UserFirstLastInitial.
            If cSettings.SignatureSlipPrintUserName Then StrBuild &= vbCrLf & "SERVER:           " & Await MiscUtilities.UserFirstLastInitial(Await CreditCards.ccUserIdFromTransactionId(transactionId, False))
            If cSettings.SignatureSlipPrintCashierName Then StrBuild &= vbCrLf & "CASHIER:          " & Await MiscUtilities.UserFirstLastInitial(Await CreditCards.ccUserIdFromTransactionId(transactionId, True))
            If cSettings.SignatureSlipPrintTicketNumber Then StrBuild &= vbCrLf & "ORDER ID:         " & txTicketNo
            ' Only the last four digits show, zero-padded first: 42 prints as XXXXXXXXXXXX0042 and
            ' 12345 as XXXXXXXXXXXX2345.
            If cSettings.SignatureSlipPrintCardNumber Then StrBuild &= vbCrLf & "ACCOUNT:          XXXXXXXXXXXX" & Right(txCard4.ToString("D4"), 4)
            If cSettings.SignatureSlipPrintSwipeType Then StrBuild &= vbCrLf & "ENTRY TYPE:       " & txReadType
            If cSettings.SignatureSlipPrintCardIssuer Then StrBuild &= vbCrLf & "CARD ISSUER:      " & txCardIssuer
            If Len(Trim(txCardMember)) > 0 Then
                If cSettings.SignatureSlipPrintCardMember Then StrBuild &= vbCrLf & "CARDHOLDER:       " & FormatCardMemberName(txCardMember)
            End If
            ' The expiry date is never printed, only a fixed mask.
            If cSettings.SignatureSlipPrintExpirationDate Then StrBuild &= vbCrLf & "EXP DATE:         XX/XX"
            If cSettings.SignatureSlipPrintTableName And tableId > 0 Then StrBuild &= vbCrLf & "TABLE:            " & Await OrderEntry.GetSeatingChartNameFromId(tableId)

            ' The bar tab name prints only when both the bar tab and remote print settings are on
            ' and a non-blank name is found; it reuses the TABLE label.
            If cSettings.SignatureSlipBarTabName And barTabId > 0 Then
                If cSettings.RemotePrintBarTabName Then
                    Dim RemoteBarTabName As String = Trim(Await OrderEntry.GetBarTabName(Await OrderEntry.GetBarTabId(barTabId)))
                    If Len(RemoteBarTabName) > 0 Then
                        StrBuild &= vbCrLf & "TABLE:            " & RemoteBarTabName
                    End If
                End If

            End If

            Select Case transactionType
                Case "1", "4"
                    StrBuild &= vbCrLf & "AMOUNT:           " & FormatNumber(txAmount, 2)
                    ' txGratuity is a string compared and added as a number through implicit
                    ' conversion, so an amount of 50 with a gratuity of "10" prints TOTAL 60.00.
                    If txGratuity > 0 Then
                        StrBuild &= vbCrLf & "GRATUITY:         " & FormatNumber(CDbl(txGratuity), 2)

                        StrBuild &= vbCrLf & "TOTAL:            " & FormatNumber(txAmount + txGratuity, 2) & vbCrLf
                    End If

                    If processingFeeNumber > 0 Then
                        ' The setting is a percentage of amount plus gratuity: 3 with an amount of
                        ' 50 and a gratuity of 10 gives 3 × 0.01 × 60 = 1.80.
                        processingFeeNumber = processingFeeNumber * 0.01 * (txAmount + txGratuity)
                        ' The fee name was cut to 15 characters, so with its colon it fits the
                        ' 18-character column used by every other label.
                        StrBuild &= vbCrLf & _customerInfo.PadSpaces(processingFeeName & ":", 18) & FormatNumber(processingFeeNumber, 2)
                    End If

                    ' Blank gratuity and total lines are written only on non-customer copies of
                    ' unvoided sales or pre-authorizations with no gratuity yet. They also need
                    ' the signature line to print and the gratuity line setting not to disable
                    ' them.
                    If Not CreditCardHelpers.PCCDisablePrintGratuityLine() = True Then
                        If booleanWouldPrintSignatureLine Then
                            If Not isVoid Then
                                If Not signatureSlipType = eSignatureSlipType.CustomerCopy Then
                                    If txGratuity = 0 Then
                                        StrBuild &= vbCrLf & vbCrLf & "GRATUITY:         $.........."
                                        StrBuild &= vbCrLf & vbCrLf & "TOTAL:            $.........."
                                        ' chargeAmount is set only here; otherwise it stays 0 and
                                        ' PrintFooter's suggestions are based on 0.
                                        chargeAmount = CType(txAmount, Double)
                                        gratuityLineVisible = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "2"
                    StrBuild &= vbCrLf & "REFUND AMOUNT:    " & FormatNumber(txAmount, 2)
                ' Codes 5 and 13 settle an earlier authorization, so the amount shown depends on
                ' whether a bar tab is involved.
                Case "5", "13" 'datacap capture

                    ' The original Datacap pre-authorization amount is looked up by ticket and
                    ' last four digits.
                    Dim preAuthAmount As Double = Await CreditCards.GetOriginalAmountDatacap(txTicketNo, txCard4)

                    If barTabId > 0 Then
                        StrBuild &= vbCrLf & "                  ***"
                        StrBuild &= vbCrLf & "BAR TAB PREAUTH:  " & FormatCurrency(preAuthAmount)
                        StrBuild &= vbCrLf & "BAR TAB ID:       " & barTabId
                        StrBuild &= vbCrLf & "                  ***"
                    End If

                    ' Without a bar tab the pre-authorized amount is shown and totalled: 40
                    ' pre-authorized with a gratuity of 8 prints TOTAL 48.00. With a bar tab the
                    ' tab total from txAmount is used instead.
                    If barTabId = 0 Then
                        StrBuild &= vbCrLf & "AMOUNT:           " & FormatNumber(preAuthAmount, 2)
                    Else
                        StrBuild &= vbCrLf & "AMOUNT:           " & FormatNumber(txAmount, 2)
                    End If

                    If txGratuity > 0 Then
                        StrBuild &= vbCrLf & "GRATUITY:         " & FormatNumber(txGratuity, 2)
                        If barTabId = 0 Then
                            StrBuild &= vbCrLf & "TOTAL:            " & FormatNumber(txGratuity + preAuthAmount, 2)
                        Else
                            StrBuild &= vbCrLf & "TOTAL:            " & FormatNumber(txGratuity + txAmount, 2)
                        End If
                    End If

                    If processingFeeNumber > 0 Then
                        If barTabId = 0 Then
                            processingFeeNumber = processingFeeNumber * 0.01 * (preAuthAmount + txGratuity)
                        Else
                            processingFeeNumber = processingFeeNumber * 0.01 * (txAmount + txGratuity)
                        End If

                        StrBuild &= vbCrLf & _customerInfo.PadSpaces(processingFeeName & ":", 18) & FormatNumber(processingFeeNumber, 2)
                    End If

                Case "41"
                    ' Debit amounts use currency formatting instead of the plain numbers of the
                    ' other cases.
                    StrBuild &= vbCrLf & "AMOUNT:           " & FormatCurrency(FormatNumber(txAmount, 2))
                    If cashBack > 0 Then
                        StrBuild &= vbCrLf & "CASH BACK:        " & FormatCurrency(FormatNumber(cashBack, 2))
                        StrBuild &= vbCrLf & "TOTAL:            " & FormatCurrency(FormatNumber(txAmount + cashBack, 2))
                    End If


            End Select

            ' The signature line is skipped for debit sales (code 41), when the setting disables
            ' it, or when the amount is under the signature minimum.
            If Not CreditCardHelpers.PCCDisablePrintSignatureLine() = True Then
                If booleanWouldPrintSignatureLine = True Then
                    If transactionType <> "41" Then
                        StrBuild &= vbCrLf & vbCrLf & "SIGNATURE:" & vbCrLf & "X................................."
                    End If
                End If
            End If

            ' Disclaimers print only on unvoided slips that are not the customer copy.
            If isVoid = False Then
                If signatureSlipType <> eSignatureSlipType.CustomerCopy Then
                    disclaimer1 = cSettings.SignatureSlipDisclaimer1
                    disclaimer2 = cSettings.SignatureSlipDisclaimer2
                    disclaimer3 = cSettings.SignatureSlipDisclaimer3
                    ' Only the first disclaimer gets a CRLF in front; the later ones follow
                    ' directly because CenterRcptLine ends each line with a line feed.
                    If Len(Trim(disclaimer1)) > 0 Then StrBuild &= vbCrLf & CenterRcptLine(disclaimer1)
                    If Len(Trim(disclaimer2)) > 0 Then StrBuild &= CenterRcptLine(disclaimer2)
                    If Len(Trim(disclaimer3)) > 0 Then StrBuild &= CenterRcptLine(disclaimer3)
                End If
            End If

            ' False selects the non-EMV footer, so the bottom lines can print.
            StrBuild &= vbCrLf & vbCrLf & PrintFooter(chargeAmount, gratuityLineVisible, False, signatureSlipSettings, receiptPrinterSettings, signatureSlipType)


            cSettings = Nothing

            Return StrBuild
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the slip for EMV and tablet responses around the processor's own print data: a status
    ''' title, chosen POS fields, then the print data. On sales and pre-authorizations the
    ''' processor's TOTAL line is swapped for gratuity and total text.
    ''' </summary>
    Private Shared Async Function FormatSignatureSlipEMV(transactionId As Integer,
                           txFollowOn As Integer,
                           transactionType As String,
                           txResult As String,
                           txAuthNo As String,
                           txReference As String,
                           txSeqNo As String,
                           txTicketNo As Integer,
                           txReadType As String,
                           txCardIssuer As String,
                           txCardMember As String,
                           txAmount As Double,
                           txGratuity As String,
                           txDateStamp As String,
                           txCard4 As Integer,
                           barTabId As Integer,
                           tableId As Integer,
                           txIdentifier As String,
                           isVoid As Boolean,
                           cashBack As Double,
                           xmlResponse As String,
                           signatureSlipSettings As CreditCardSignatureSlipSettings,
                           receiptPrinterSettings As ReceiptPrinterSettings,
                           _signatureSlipType As eSignatureSlipType,
                           isTablet As Boolean) As Task(Of String)
        Try
            Dim strBuilder As String = String.Empty
            Dim strBarCodeString As String = String.Empty
            Dim BarCodeString As String = String.Empty

            Dim cSettings As CreditCardSignatureSlipSettings = signatureSlipSettings
            Dim processingFeeNumber As Double = cSettings.SignatureSlipProcessingFee
            Dim processingFeeName As String = Left(cSettings.SignatureSlipFeeDescription, 15)
            Dim chargeAmount As Double
            Dim disclaimer1 As String = String.Empty
            Dim disclaimer2 As String = String.Empty
            Dim disclaimer3 As String = String.Empty
            Dim disclaimer4 As String = String.Empty
            Dim voidText As String = String.Empty
            Dim voidTransType As Boolean
            Dim totalAmountText As String = String.Empty

            If Not isTablet Then
                EMVSignatureSlip(CreditCardHelpers.ParseXMLTag(xmlResponse, "PrintData", True))
            End If

            Dim strTransactType As String = strTransactionType(transactionType)


            If Not isTablet Then
                ' A successful or approved command leaves voidText empty unless the transaction is
                ' voided. Any other status puts the status value itself there, so a declined
                ' response prints its status as a centred title.
                If DatacapHelpers.DatacapCmdStatusMatch(xmlResponse, "Success") Or DatacapHelpers.DatacapCmdStatusMatch(xmlResponse, "Approved") Then
                    If isVoid Then
                        voidText = "VOID"
                    End If
                Else
                    voidText = DatacapHelpers.DatacapCmdStatusValue(xmlResponse)
                End If
            Else
                If DatacapHelpers.DCDirectCmdStatusMatch(xmlResponse, "Success") Or DatacapHelpers.DCDirectCmdStatusMatch(xmlResponse, "Approved") Then
                    If isVoid Then
                        voidText = "VOID"
                    End If
                Else
                    voidText = DatacapHelpers.DCDirectCmdStatusValue(xmlResponse)
                End If
            End If

            ' Unlike the standard layout, the header starts without a leading CRLF.
            strBuilder &= PrintHeader(strTransactType, signatureSlipSettings)

            If Len(voidText) > 0 Then
                strBuilder &= vbCrLf & CenterRcptLine(voidText.ToUpper) & vbCr
            End If

            If cSettings.SignatureSlipPrintTransactionType Then strBuilder &= vbCrLf & CenterRcptLine(strTransactType) & vbCr

            ' Tablet responses are read with the DCDirect parser and the others with the standard
            ' one; the same split applies to status checks and to the TOTAL search below.
            Dim strPrintData As String = If(isTablet, DatacapHelpers.ParsePrintDataDCDirect(xmlResponse), DatacapHelpers.ParsePrintData(xmlResponse))

            If cSettings.SignatureSlipPrintTransactionId Then strBuilder &= vbCrLf & "POS TRANSACTION ID: " & transactionId

            If cSettings.SignatureSlipPrintUserName Then strBuilder &= vbCrLf & "SERVER: " & Await MiscUtilities.UserFirstLastInitial(Await CreditCards.ccUserIdFromTransactionId(transactionId, False))
            If cSettings.SignatureSlipPrintCashierName Then strBuilder &= vbCrLf & "CASHIER: " & Await MiscUtilities.UserFirstLastInitial(Await CreditCards.ccUserIdFromTransactionId(transactionId, True))
            If cSettings.SignatureSlipPrintTicketNumber Then strBuilder &= vbCrLf & "ORDER ID: " & txTicketNo

            If cSettings.SignatureSlipPrintTableName And tableId > 0 Then strBuilder &= vbCrLf & "TABLE: " & Await OrderEntry.GetSeatingChartNameFromId(tableId)
            ' Here the fee uses a 17-character label column and currency formatting, unlike the 18
            ' columns of the standard layout.
            If processingFeeNumber > 0 Then
                processingFeeNumber = processingFeeNumber * 0.01 * (txAmount + txGratuity)
                strBuilder &= vbCrLf & _customerInfo.PadSpaces(processingFeeName & ":", 17) & FormatCurrency(processingFeeNumber)
            End If

            If cSettings.SignatureSlipBarTabName And barTabId > 0 Then
                If cSettings.RemotePrintBarTabName Then
                    Dim RemoteBarTabName As String = Trim(Await OrderEntry.GetBarTabName(Await OrderEntry.GetBarTabId(barTabId)))
                    If Len(RemoteBarTabName) > 0 Then
                        strBuilder &= vbCrLf & "TABLE: " & RemoteBarTabName
                    End If
                End If
            End If

            ' The print data goes after the POS fields, so the fee and table lines appear above
            ' the processor's lines.
            strBuilder &= strPrintData

            Select Case transactionType
                Case "1", "4"
                    If txGratuity > 0 Then
                        totalAmountText &= vbCrLf & "GRATUITY:         " & FormatNumber(CDbl(txGratuity), 2)
                        totalAmountText &= vbCrLf & "TOTAL:            " & FormatNumber(txAmount + txGratuity, 2) & vbCrLf
                    End If

                    'this is EMV - if approval text is > 0 (like "Approved by CMV.." then no print below.   New business users dont want below printing.  It can be disabled from card payment settings
                    If Len(voidText) = 0 Then
                        ' Comparing the setting with Nothing holds when it returns False. Blank
                        ' lines are also skipped when the print data mentions verified pin in any
                        ' letter case, or when a gratuity is already recorded.
                        If CreditCardHelpers.PCCDisablePrintGratuityLine() = Nothing AndAlso txGratuity = 0 AndAlso Not strPrintData.ToLower.Contains("verified pin") AndAlso txGratuity = 0 Then
                            totalAmountText &= vbCrLf & "GRATUITY:                   __________"
                            totalAmountText &= vbCrLf & vbCrLf & "TOTAL:                      __________"
                            chargeAmount = txAmount
                        End If
                    End If

                    ' Separator lines of ten equals signs followed by CRLF are removed from the
                    ' whole slip built so far.
                    strBuilder = strBuilder.Replace("==========" & vbCrLf, String.Empty)

                    ' Tablet responses are searched in RStream and others in PrintData for the
                    ' processor's TOTAL line.
                    Dim paymentTotalText As String = If(isTablet, GetTotalAmountTextEMV(CreditCardHelpers.ParseXMLTag(xmlResponse, "RStream", True)), GetTotalAmountTextEMV(CreditCardHelpers.ParseXMLTag(xmlResponse, "PrintData", True)))
                    ' The length check matters because String.Replace throws on an empty search
                    ' string. When totalAmountText is empty, i.e. no gratuity and no blank lines,
                    ' the processor's TOTAL line is deleted from the slip.
                    If Len(paymentTotalText) > 0 Then
                        strBuilder = strBuilder.Replace(paymentTotalText, totalAmountText)
                    End If
            End Select


            ' True selects the EMV footer, which prints only suggestions and the copy label,
            ' without the bottom lines.
            strBuilder &= PrintFooter(chargeAmount, True, True, signatureSlipSettings, receiptPrinterSettings, _signatureSlipType)

            cSettings = Nothing

            Return strBuilder
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Maps numeric transaction type codes to slip titles; 13 is shown as adding a gratuity, and
    ''' any code not listed gives an empty string.
    ''' </summary>
    Private Shared Function strTransactionType(transactionType As Integer) As String
        Try
            Dim strReturn As String
            Select Case transactionType
                Case 1
                    strReturn = "CREDIT CARD SALE"
                Case 2
                    strReturn = "CREDIT CARD REFUND"
                Case 13
                    strReturn = "CREDIT CARD ADD GRATUITY"
                Case 4
                    strReturn = "CREDIT CARD PRE-AUTHORIZATION"
                Case 5
                    strReturn = "CREDIT CARD POST-AUTHORIZATION"
                Case 41
                    strReturn = "DEBIT CARD SALE"
                Case Else
                    strReturn = String.Empty
            End Select
            Return strReturn
        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Always returns Classic_Web_Service_Format, which is why FormatSignatureSlip's routing
    ''' depends only on the tablet flag and the presence of PrintData.
    ''' </summary>
    Public Shared Function DatacapIntegrationType() As eDatacapIntegrationType
        Try
            Return eDatacapIntegrationType.Classic_Web_Service_Format
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
