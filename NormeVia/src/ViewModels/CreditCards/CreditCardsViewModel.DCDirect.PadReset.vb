' Resets the customer-facing EMV pad. It looks up the configured Datacap Direct device and stamps
' the shared DataCapRequest with that device, the package id and a new sequence number. It then
' builds the pad-reset XML from that request and sends it to the device after a fixed pause.
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel


#Region "Datacap Direct (and other EMV devices) Functions"


#End Region

#Region "Members (customer facing device EMV devices"


#End Region
#Region "Methods/Functions"

#Region "Datacap Direct (and other EMV devices) Functions"


    Private Async Function ProcessEMVPadReset() As Task
        Try
            Dim dcDevice As DCDirectDevice = Await HttpClient.DCDirectDevice(CreditCardHelpers.DCDirectDeviceId())
            Dim DataCapRequest = Me.DataCapRequest
            DataCapRequest.DCDirectDevice = dcDevice
            DataCapRequest.PosPackageId = Me.PosPackageId
            ' A sequence number is requested from the server on every reset, before the XML is
            ' built, so the XML carries this call's number.
            DataCapRequest.SequenceNo = Await HttpClient.GetSequenceNumber()
            Dim StaticXmlData As String = PosExtensions.DCDirectTransaction.DCDirectEMVPadResetXml(Me.DataCapRequest)
            ' There is a fixed five-second wait between building the XML and sending it; the XML
            ' is already built, so the wait does not change what is sent.
            Await Task.Delay(5000)
            Await PosExtensions.DCDirectTransaction.ProcessDCDirectTransaction(StaticXmlData, dcDevice)
        Catch ex As Exception
            ' Any failure in the device lookup, the XML build or the send is only logged, so the
            ' returned Task still completes normally.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


#End Region

#End Region



End Class

End Namespace
