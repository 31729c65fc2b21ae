' Builds the card signature slip settings by awaiting one string, bool or numeric setting read at
' a time, each with its own default. The other methods of this class then read these fields.
' PrintHeader uses the top lines and the logo flag. PrintFooter uses the bottom lines and gratuity
' suggestions. The two slip formatters use the print flags, the signature minimum, the fee and the
' disclaimers. Callers must check for Nothing before handing the result to those formatters.
Imports LormeTia
Imports LormeTia.Common
Imports LormeTia.Enums
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Utilities

Partial Public Class CreditCardSignatureSlip

    ''' <summary>
    ''' Each setting is read by a key equal to its property name. With no keys stored the result is
    ''' a bare slip: every print flag off, header, footer and disclaimer text empty, no fee and no
    ''' signature minimum.
    ''' </summary>
    Public Shared Async Function GetCreditCardSignatureSlipSettings() As Task(Of CreditCardSignatureSlipSettings)
        Try

            Dim result As New CreditCardSignatureSlipSettings

            ' Each read is awaited before the next begins. A failure stops the remaining reads and
            ' goes to the catch block.
            With result
                ' VatTax is not a print option. PrintCreditCardSignatureSlip passes it to the
                ' bar-tab order total lookup.
                .VatTax = Await MiscUtilities.GetBool("VatTax", False)
                ' Top and bottom lines are trimmed when printed, and a blank one is skipped, so
                ' the empty defaults add no lines.
                .SignatureSlipTopLine1 = Await MiscUtilities.GetString("SignatureSlipTopLine1", "")
                .SignatureSlipTopLine2 = Await MiscUtilities.GetString("SignatureSlipTopLine2", "")
                .SignatureSlipTopLine3 = Await MiscUtilities.GetString("SignatureSlipTopLine3", "")
                .SignatureSlipTopLine4 = Await MiscUtilities.GetString("SignatureSlipTopLine4", "")
                .SignatureSlipTopLine5 = Await MiscUtilities.GetString("SignatureSlipTopLine5", "")
                .SignatureSlipBottomLine1 = Await MiscUtilities.GetString("SignatureSlipBottomLine1", "")
                .SignatureSlipBottomLine2 = Await MiscUtilities.GetString("SignatureSlipBottomLine2", "")
                .SignatureSlipBottomLine3 = Await MiscUtilities.GetString("SignatureSlipBottomLine3", "")
                .SignatureSlipBottomLine4 = Await MiscUtilities.GetString("SignatureSlipBottomLine4", "")
                .SignatureSlipBottomLine5 = Await MiscUtilities.GetString("SignatureSlipBottomLine5", "")
                ' This matters only when SignatureSlipBarTabName is on and the transaction has a
                ' bar tab. Both slip formats then add the tab name as a TABLE line.
                .RemotePrintBarTabName = Await MiscUtilities.GetBool("RemotePrintBarTabName", False)

                ' 0 means no minimum, so the signature line always prints.
                .SignatureLineMinimum = Await MiscUtilities.GetNumeric("SignatureLineMinimum", 0)
                ' Of the flags from here through SignatureSlipPrintTableName, the EMV format reads
                ' only the transaction type, transaction id, user, cashier, ticket and table name
                ' flags.
                .SignatureSlipPrintTransactionType = Await MiscUtilities.GetBool("SignatureSlipPrintTransactionType", False)
                .SignatureSlipPrintTransactionId = Await MiscUtilities.GetBool("SignatureSlipPrintTransactionId", False)
                .SignatureSlipPrintResult = Await MiscUtilities.GetBool("SignatureSlipPrintResult", False)
                .SignatureSlipPrintDate = Await MiscUtilities.GetBool("SignatureSlipPrintDate", False)
                .SignatureSlipPrintTime = Await MiscUtilities.GetBool("SignatureSlipPrintTime", False)
                .SignatureSlipPrintAuthNumber = Await MiscUtilities.GetBool("SignatureSlipPrintAuthNumber", False)
                .SignatureSlipPrintReferenceNumber = Await MiscUtilities.GetBool("SignatureSlipPrintReferenceNumber", False)
                .SignatureSlipPrintSequenceNumber = Await MiscUtilities.GetBool("SignatureSlipPrintSequenceNumber", False)
                .SignatureSlipPrintUserName = Await MiscUtilities.GetBool("SignatureSlipPrintUserName", False)
                .SignatureSlipPrintCashierName = Await MiscUtilities.GetBool("SignatureSlipPrintCashierName", False)
                .SignatureSlipPrintTicketNumber = Await MiscUtilities.GetBool("SignatureSlipPrintTicketNumber", False)
                .SignatureSlipPrintCardNumber = Await MiscUtilities.GetBool("SignatureSlipPrintCardNumber", False)
                .SignatureSlipPrintSwipeType = Await MiscUtilities.GetBool("SignatureSlipPrintSwipeType", False)
                .SignatureSlipPrintCardIssuer = Await MiscUtilities.GetBool("SignatureSlipPrintCardIssuer", False)
                .SignatureSlipPrintCardMember = Await MiscUtilities.GetBool("SignatureSlipPrintCardMember", False)
                .SignatureSlipPrintExpirationDate = Await MiscUtilities.GetBool("SignatureSlipPrintExpirationDate", False)
                .SignatureSlipPrintTableName = Await MiscUtilities.GetBool("SignatureSlipPrintTableName", False)
                .SignatureSlipBarTabName = Await MiscUtilities.GetBool("SignatureSlipBarTabName", False)
                ' Disclaimers appear only on non-EMV slips. Each one goes through CenterRcptLine,
                ' so it prints only in the two Epson printer modes.
                .SignatureSlipDisclaimer1 = Await MiscUtilities.GetString("SignatureSlipDisclaimer1", "")
                .SignatureSlipDisclaimer2 = Await MiscUtilities.GetString("SignatureSlipDisclaimer2", "")
                .SignatureSlipDisclaimer3 = Await MiscUtilities.GetString("SignatureSlipDisclaimer3", "")
                ' The suggestions are based on the write-in charge amount. That amount stays 0
                ' unless blank gratuity lines were printed.
                .SignatureSlipPrintGratuitySuggestions = Await MiscUtilities.GetBool("SignatureSlipPrintGratuitySuggestions", False)
                .SignatureSlipPrintBitmapLogo = Await MiscUtilities.GetBool("SignatureSlipPrintBitmapLogo", False)
                ' A percentage of amount plus gratuity; 0 disables the fee line.
                .SignatureSlipProcessingFee = Await MiscUtilities.GetNumeric("SignatureSlipProcessingFee", 0)
                ' Only the first 15 characters are printed.
                .SignatureSlipFeeDescription = Await MiscUtilities.GetString("SignatureSlipFeeDescription", "")



            End With

            Return result

        Catch ex As Exception
            WriteErrorLog(ex)
            ' If any read fails, callers receive Nothing, never partly filled settings.
            Return Nothing
        End Try
    End Function

End Class
