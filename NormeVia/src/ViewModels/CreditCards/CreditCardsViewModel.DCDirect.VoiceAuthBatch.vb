' Runs three Datacap DCDirect operations for the credit card screen: a voice authorization, a
' batch summary and a batch close. Each one fetches the configured DCDirect device and sends an
' XML request through DCDirectTransaction.ProcessDCDirectTransaction. It then maps the response
' onto shared view properties such as the colors, the result icon and the panel visibility flags.
' The summary fills BatchSummary and opens the settlement confirmation. The close first repeats
' the summary request so it can pass the batch number, item count and net total into the close
' request. Every operation sets PleaseWaitVisible while it runs, and on an exception logs it and
' clears that flag.
Imports LormeTia
Imports Microsoft.VisualBasic.Strings
Imports PosExtensions
Imports PosExtensions.CreditCardHelpers
Imports PosExtensions.SharedMethods
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports System.Threading.Tasks

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Builds a voice-auth request on the shared DataCapRequest, sends it, and switches the view to
    ''' the response panel with success or error styling.
    ''' </summary>
    Private Async Function ProcessVoiceAuthDCDirect() As Task
        Try
            ' The device lookup is awaited before PleaseWaitVisible is set, so the wait indicator
            ' is not yet showing while it runs.
            Dim DCDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId())
            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty
            With DataCapRequest
                .DCDirectDevice = DCDirectDevice
                .PosPackageId = PosPackageId()
                .MerchantId = DCDirectTransaction.DCDirectMerchantId()
                ' TerminalId defaults to the POS station id and is replaced below only when
                ' DCDirectTerminalId is non-empty; Len returns 0 for Nothing as well as for an
                ' empty string.
                .TerminalId = GetPosStationId().ToString
                ' A fresh sequence number is requested from the HTTP client for each voice-auth
                ' request.
                .SequenceNo = Await HttpClient.GetSequenceNumber
                If Len(DCDirectTerminalId) > 0 Then
                    .TerminalId = DCDirectTerminalId()
                End If
                .OperatorID = CurrentUser.UserId.ToString
                .TranType = "Credit"
                .TranCode = "EMVVoiceAuth"
                .InvoiceNo = "15"
                .AuthCode = "225599"
            End With

            Dim DatacapResponse As DatacapResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectTransaction.DCDirectVoiceAuthXml(DataCapRequest, 51), DCDirectDevice)
            TransactionResultHeaderText = UCase(DatacapResponse.CmdStatus)
            ReversalFromResponseButtonVisible = False
            ' The comparison with "Success" is case-sensitive; any other status, including an
            ' empty one, takes the error branch. The header shows the same status in upper case.
            If DatacapResponse.CmdStatus = "Success" Then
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
            ' Fills the settlement confirmation labels but keeps that confirmation and the batch
            ' summary hidden, so only the response panel shows.
            IDEntryConfirmationTopHeaderText = "BATCH SETTLEMENT"
            IDEntryConfirmationCenterText = "BATCH SETTLEMENT"
            ConfirmationProcessButtonText = "SETTLE BATCH"
            IDEntryConfirmationVisible = False
            BatchSummaryVisible = False
            ResponseVisible = True
            PleaseWaitVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try
    End Function

    Private Async Function ProcessBatchSummaryDCDirect() As Task
        Try
            Dim DCDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId())
            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty
            ' The summary request is built from the current user's id and the POS package id.
            Dim DatacapResponse As DatacapResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectTransaction.DCDirectBatchSummaryXML(CurrentUser.UserId, PosPackageId), DCDirectDevice)
            TransactionResultHeaderText = UCase(DatacapResponse.CmdStatus)
            ' Value2 to Value4 are read from the raw XML by tag name, while Value1 is the
            ' response's text message in upper case.
            BatchSummary = New BatchSummary With {.Header1 = "STATUS", .Header2 = "BATCH NUMBER", .Header3 = "BATCH ITEM COUNT", .Header4 = "NET BATCH TOTAL",
                .Value1 = UCase(DatacapResponse.TextResponse), .Value2 = ParseXMLTag(DatacapResponse.XMLResponse, "BatchNo", True), .Value3 = ParseXMLTag(DatacapResponse.XMLResponse, "BatchItemCount", True), .Value4 = ParseXMLTag(DatacapResponse.XMLResponse, "NetBatchTotal", True)}
            ReversalFromResponseButtonVisible = False
            If DatacapResponse.CmdStatus = "Success" Then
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
            IDEntryConfirmationTopHeaderText = "BATCH SETTLEMENT"
            IDEntryConfirmationCenterText = "BATCH SETTLEMENT"
            ConfirmationProcessButtonText = "SETTLE BATCH"
            ' Shows the confirmation and the summary together so the operator can review the
            ' totals before pressing "SETTLE BATCH"; ResponseVisible is not changed here.
            IDEntryConfirmationVisible = True
            BatchSummaryVisible = True
            PleaseWaitVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try
    End Function

    ''' <summary>
    ''' Closes the current batch in two round trips to the same device: a summary request and then a
    ''' close request.
    ''' </summary>
    Private Async Function ProcessBatchCloseDCDirect() As Task
        Try
            Dim DatacapResponse As DatacapResponse
            Dim DCDirectDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(DCDirectDeviceId())
            PleaseWaitVisible = True
            OverrideDuplicateVisible = False
            ReversalFromResponseButtonVisible = False
            ResponseFooterText = String.Empty
            ' The summary's CmdStatus is not checked, so the close request is sent with whatever
            ' values the three tags parse to.
            DatacapResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectTransaction.DCDirectBatchSummaryXML(CurrentUser.UserId, PosPackageId), DCDirectDevice)
            Dim BatchNo As String = ParseXMLTag(DatacapResponse.XMLResponse, "BatchNo", True)
            Dim BatchItemCount As String = ParseXMLTag(DatacapResponse.XMLResponse, "BatchItemCount", True)
            Dim NetBatchTotal As String = ParseXMLTag(DatacapResponse.XMLResponse, "NetBatchTotal", True)
            ' DatacapResponse is reassigned here, so from this point it holds the close response
            ' and not the summary.
            DatacapResponse = Await DCDirectTransaction.ProcessDCDirectTransaction(DCDirectTransaction.DCDirectBatchCloseXML(CurrentUser.UserId, BatchNo, BatchItemCount, NetBatchTotal), DCDirectDevice)

            ReversalFromResponseButtonVisible = False
            If DatacapResponse.CmdStatus = "Success" Then
                ResponseButtonsVisible = True
                ResponseIconData = ResponseIconCheckMark
                ResultsBackgroundColor = "DarkGreen"
                ResultsForegroundColor = "White"
                ' The STATUS field shows a fixed SUCCESS or ERROR instead of the raw CmdStatus.
                ResponseFieldText1 = "STATUS"
                ResponseFieldValue1 = "SUCCESS"
            Else
                ResponseButtonsVisible = False
                ResponseIconData = ResponseIconError
                ResultsBackgroundColor = "Red"
                ResultsForegroundColor = "White"
                ResponseFieldText1 = "STATUS"
                ResponseFieldValue1 = "ERROR"
            End If
            ResponseFieldText2 = "BATCH NO"
            ResponseFieldText3 = "BATCH ITEM COUNT"
            ResponseFieldText4 = "NET BATCH TOTAL"

            ' These values are parsed from the close response, not taken from the summary values
            ' sent in the request; only the batch number is converted to upper case.
            ResponseFieldValue2 = UCase(ParseXMLTag(DatacapResponse.XMLResponse, "BatchNo", True))
            ResponseFieldValue3 = ParseXMLTag(DatacapResponse.XMLResponse, "BatchItemCount", True)
            ResponseFieldValue4 = ParseXMLTag(DatacapResponse.XMLResponse, "NetBatchTotal", True)
            ResponseButtonsVisible = False
            ResponseVisible = True
            PleaseWaitVisible = False
            IDEntryConfirmationVisible = False
            Select Case ParseXMLTag(DatacapResponse.XMLResponse, "PostProcess", True)
                Case "EMVParamDownloadRequired"
            End Select
        Catch ex As Exception
            ' The failure handling matches the other two operations: the exception is logged and
            ' only PleaseWaitVisible is cleared.
            ErrorLog.WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try
    End Function

End Class
End Namespace
