Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports SettingsHelpers.RegistryHelpers

Public Module CreditCardHelpers
    Public Enum CCTransMethod
        PreAuthCapture
        SaleAddGratuity
        ''' <summary>
        ''' Other names of PreAuthCapture (the settings' "Preauth/Capture", stored 0), as the credit
        ''' card screen calls it.
        ''' </summary>
        PreAuth = PreAuthCapture
        Capture = PreAuthCapture
        DCDirectPreAuth = PreAuthCapture
        ''' <summary>
        ''' Methods that no stored setting selects: CCProcessingMethod never returns them.
        ''' </summary>
        Simulator = 2
        ProcessOnline = 3
        ''' <summary>
        ''' The card screen names the two stored methods by the processor that works that way:
        ''' Datacap pre-authorises (PreAuthCapture), Heartland captures the sale (SaleAddGratuity).
        ''' </summary>
        Datacap = PreAuthCapture
        Heartland = SaleAddGratuity
        DCDirect = 6
    End Enum

    Public Enum tCCProcessingMethod
        ccManual = 0
        ''' <summary>
        ''' No card processor: the same as ccManual.
        ''' </summary>
        ccNone = ccManual
        ccInternalAll = 1 + 1
        ccNetCard = 2 + 1
        ''' <summary>
        ''' ccMethod also maps a stored 4 to ccDatacap.
        ''' </summary>
        ccDatacap = 4 + 1
        ''' <summary>
        ''' The three NCH interfaces, stored 5 to 7 (between Datacap and Credomatic); ccMethod
        ''' does not list them, so it gives ccManual for them.
        ''' </summary>
        NCHWelsanexDevice = 5 + 1
        NCHWelsanexXT = 6 + 1
        NCHApp = 7 + 1
        ccCredomatic = 8 + 1
        ccTransactor = 9 + 1
        ccDCDirect = 10 + 1
        ''' <summary>
        ''' Other names for the members above, as the settle and credit card screens call them
        ''' (the settings offer "Enter Manually" 0 and "DC Direct" 11).
        ''' </summary>
        ManualEnter = ccManual
        NotSet = ccManual
        Datacap = ccDatacap
        DCDirect = ccDCDirect
        ''' <summary>
        ''' Interfaces that no stored setting selects: ccMethod gives ccManual for them.
        ''' </summary>
        CreditCardTerminal = 12
        DatacapP2PE = 13
        DatacapWebservice = 14
        DataCapPreAuthWithRA = 15
        ''' <summary>
        ''' The DC Direct interface (ccDCDirect) as the credit card screen calls it.
        ''' </summary>
        DcDirectModule = ccDCDirect
        EMVDcPreAuthModule = 17
        Magensa = 18
        NewGenEPX = ccDCDirect
        cPOSDc = ccDCDirect
        cPOSDcISO = 21
    End Enum

    ''' <summary>
    ''' The stored PrintSignatureSlips setting: 0 (also a missing setting) prints no slip, 1 the
    ''' merchant slip, 2 the customer slip; any other number prints both.
    ''' </summary>
    Public Enum tPCCPrintSignatureSlips
        PearlDefault = 0
        MerchantOnly = 1
        CustomerOnly = 2
    End Enum
    Public Function DCDirectDeviceId() As Integer
        Try
            Dim sDeviceId As String = Xamarin.Essentials.Preferences.Get("DCDirectDevice", "0")
            ' A missing or non-numeric setting gives device 0.
            Return If(IsNumeric(sDeviceId), CInt(sDeviceId), 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DCDirectDeviceId")
            Return 0
        End Try
    End Function
    Public Function CCProcessingMethod() As CCTransMethod
        Try
            Dim sCCTransType As String = Xamarin.Essentials.Preferences.Get("CreditCardTransactionType", "0")
            Dim eCCTransType As Integer = If(IsNumeric(sCCTransType), CInt(sCCTransType), 0)
            ' Only a stored 0, or a missing or non-numeric setting, means PreAuthCapture. Any
            ' other number means SaleAddGratuity, and so does an exception.
            Return If(eCCTransType = CCTransMethod.PreAuthCapture, CCTransMethod.PreAuthCapture, CCTransMethod.SaleAddGratuity)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CCProcessingMethod")
            Return CCTransMethod.SaleAddGratuity
        End Try
    End Function
    Public Function ccMethod() As tCCProcessingMethod
        Try
            Dim sCCMethod As String = ""
            sCCMethod = Xamarin.Essentials.Preferences.Get("CreditCardInterface", "0")
            If IsNumeric(sCCMethod) = False Then sCCMethod = "0"
            ' Stored 4 and 5 both give ccDatacap. Any unlisted number gives ccManual, and so does
            ' a value too large for CInt, through the catch.
            Select Case CInt(sCCMethod)
                Case tCCProcessingMethod.ccDatacap
                    Return tCCProcessingMethod.ccDatacap
                Case tCCProcessingMethod.ccDatacap - 1
                    Return tCCProcessingMethod.ccDatacap
                Case tCCProcessingMethod.ccCredomatic
                    Return tCCProcessingMethod.ccCredomatic
                Case tCCProcessingMethod.ccTransactor
                    Return tCCProcessingMethod.ccTransactor
                Case tCCProcessingMethod.ccDCDirect
                    Return tCCProcessingMethod.ccDCDirect
                Case Else
                    Return tCCProcessingMethod.ccManual
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ccMethod")
            Return tCCProcessingMethod.ccManual
        End Try
    End Function

    Public Function ParseXMLTag(ByVal response As String, ByVal TagName As String, Optional ByVal DoTrim As Boolean = True) As String
        Try

            Dim sStart As String = "<" & TagName & ">"
            ' InStr is 1-based and returns 0 when the text is not found. Only the first opening
            ' and first closing tag are used.
            Dim idx As Integer = InStr(response, sStart)
            Dim idxEnd As Integer = InStr(response, "</" & TagName & ">")
            idx = idx + Len(sStart)
            ' For "<A>x</A>" with tag A: idx = 1 + 3 = 4, the closing tag is at 5, ln = 1, and the
            ' result is "x". A missing or empty tag gives ln of 0 or less and an empty result.
            Dim ln As Integer = idxEnd - idx
            If ln > 0 Then
                ParseXMLTag = Mid(response, idx, ln)
            Else
                ParseXMLTag = String.Empty
            End If
            If DoTrim Then
                ParseXMLTag = Trim(ParseXMLTag)
            Else
                ParseXMLTag = ParseXMLTag
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ParseXMLTag")
            Return String.Empty
        End Try
    End Function
    Public Function PCCDisablePrintGratuityLine() As Boolean
        Dim cmp As String = String.Empty
        Try
            cmp = RegRead("CreditCards", "DisablePrintGratuityLine")
            ' Accepts "1" or "True", unlike PCCDisablePrintSignatureLine, which accepts only "1".
            Return (cmp = "1" OrElse cmp = "True")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PCCDisablePrintGratuityLine")
            Return False
        End Try
    End Function
    Public Function PCCDisablePrintSignatureLine() As Boolean
        Try

            If RegRead("CreditCards", "DisablePrintSignatureLine") = "1" Then Return True Else Return False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PCCDisablePrintSignatureLine")
            Return False
        End Try
    End Function
    Public Function PCCPrintCopies() As Integer
        Try
            Dim iCopies As String = RegRead("CreditCards", "PrintCopies")
            ' The string is compared with 4 as a number. Values of 4 or more, and non-numeric
            ' values, give 0 copies.
            If IsNumeric(iCopies) AndAlso iCopies < 4 Then Return CInt(iCopies)
            Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PCCPrintCopies")
            Return 0
        End Try
    End Function
    Public Function PCCPrintSignatureSlips() As Integer
        Try
            Dim isSigSlips As String = RegRead("CreditCards", "PrintSignatureSlips")
            If IsNumeric(isSigSlips) Then Return CInt(isSigSlips) Else Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PCCPrintSignatureSlips")
            Return 0
        End Try
    End Function
End Module
