' Partial view model for the credit-card screen. It keeps the bindable state of its panels (amount
' entry, ID entry, voice authorization, please-wait, response fields, batch summaries, bar tab
' presets) in private backing fields exposed through change-notifying properties. Each property in
' this part has a setter that returns early when the new value equals the stored one; otherwise it
' stores the value and raises OnPropertyChanged from BaseViewModel, so bindings refresh only on
' real changes. Three helper functions build request values: a terminal identifier, a package
' label carrying the running app version, and a gratuity suggestion fragment worked out from the
' amount, four prompt percentages and the processing-fee settings. Each helper catches its own
' exceptions, logs them through ErrorLog and returns a fallback string instead of throwing.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports Microsoft.VisualBasic.Strings
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The text sends the operator to an override button, so it only fits where such a button is
    ''' offered next to it.
    ''' </summary>
    Private Const DuplicateTransactionMessage As String = "The payment processor has reported that this may be a duplicate payment. A duplicate transaction error occurs when the same card is used to process a payment of the same amount in the same batch. If this is not a duplicate payment, click the override button to process the transaction."
    ''' <summary>
    ''' These are path-geometry strings made of move, line, curve and close commands, kept as
    ''' constants so an icon can be changed by assigning a string to an icon-data property such as
    ''' _ResponseIconData.
    ''' </summary>
    Private Const InfoIcon = "M 49.9973,5 C 25.14553,5 5,25.1455 5,49.99732 5,74.84912 25.14553,95.00002 49.9973,95.00002 74.84906,95.00002 95,74.84912 95,49.99732 95,25.1455 74.84906,5 49.9973,5 z m 0,16.5908 c 3.87387,0 7.01916,3.1398 7.01916,7.0137 0,3.8739 -3.14529,7.0138 -7.01916,7.0138 -3.87388,0 -7.01376,-3.1399 -7.01376,-7.0138 0,-3.8739 3.13988,-7.0137 7.01376,-7.0137 z m 0,18.7051 c 1.71433,0 3.41994,0.6822 4.62356,1.8495 1.20362,1.1672 1.88989,2.8061 1.86565,4.4451 l 0,25.52422 c 0.0245,1.6546 -0.67386,3.308 -1.8981,4.4776 -1.22422,1.1696 -2.95805,1.8418 -4.68845,1.8169 -1.69797,-0.024 -3.37014,-0.7171 -4.55327,-1.8818 -1.18313,-1.1647 -1.86269,-2.7891 -1.83861,-4.4127 l 0,-25.52422 c -0.0242,-1.639 0.66744,-3.2779 1.87106,-4.4451 1.20362,-1.1673 2.90382,-1.8495 4.61816,-1.8495 z"
    Private Const ResponseIconError = "M424.654,182.116H49.736V157.95c0-16.568,13.432-30,30-30h314.918c16.568,0,30,13.432,30,30 V182.116z M296.527,380.468c-21.656-21.656-33.584-50.451-33.584-81.076c0-24.227,7.471-47.303,21.309-66.609H49.736V352.95 c0,16.568,13.432,30,30,30h219.359C298.23,382.136,297.371,381.312,296.527,380.468z M167.404,331.95H95.736v-19h71.668V331.95z M227.904,292.45H95.736v-19h132.168V292.45z M377.604,214.733c-46.754,0-84.66,37.902-84.66,84.66 c0,46.754,37.906,84.656,84.66,84.656c46.756,0,84.66-37.902,84.66-84.656C462.264,252.636,424.359,214.733,377.604,214.733z M409.711,349.755l-31.695-31.693l-31.695,31.695l-17.023-17.033l31.689-31.693l-31.693-31.689l17.033-17.023l31.688,31.682 l31.682-31.686l17.037,17.025l-31.688,31.691l31.693,31.686L409.711,349.755z"
    Private Const ResponseIconQuestion = "M261.564,332.241c-11.241,0-20.358-9.117-20.358-20.362c0-11.24,9.118-20.355,20.358-20.355 c11.245,0,20.359,9.115,20.359,20.355C281.924,323.124,272.81,332.241,261.564,332.241z M277.572,272.065v3.661 c0,0-30.524,0-33.562,0v-3.661c0-10.364,1.513-23.658,13.545-35.216c12.032-11.559,27.068-21.107,27.068-35.548 c0-15.964-11.078-24.407-25.047-24.407c-23.277,0-24.796,24.139-25.371,29.454h-32.643c0.871-25.172,11.508-60.38,58.208-60.38 c40.469,0,58.665,27.104,58.665,52.521C318.437,238.945,277.572,245.972,277.572,272.065z M50.918,446.647 C67.583,413.5,86.083,368,85.135,336.276C62.684,309.204,50,274.316,50,238.783c0-100.183,97.19-173.431,206-173.431 c108.132,0,206,72.698,206,173.431c0,104.894-115.562,202.853-274.119,163.914C159.083,420.5,95.583,438.5,50.918,446.647z M256,105.469c-91.469,0-165.884,59.805-165.884,133.314c0,38.68,16.694,63.037,40.256,87.055 c-4.789,35.662-16.289,66.662-16.289,66.662s34-9,72.629-31.56c147.805,39.194,235.171-46.094,235.171-122.157 C421.883,165.273,347.468,105.469,256,105.469z"
    Private Const ResponseIconPrinter = "M36 290.5125A9.375 9.375 0 0 0 44.1375 287.8875L56.25 275.75625L68.3625 287.8875A9.375 9.375 0 0 0 81.6375 287.8875L93.75 275.75625L105.8625 287.8875A9.375 9.375 0 0 0 119.1375 287.8875L131.25 275.75625L143.3625 287.8875A9.375 9.375 0 0 0 156.6375 287.8875L168.75 275.75625L180.8625 287.8875A9.375 9.375 0 0 0 194.1375 287.8875L206.25 275.75625L218.3625000000001 287.8875A9.375 9.375 0 0 0 231.6375000000001 287.8875L243.7500000000001 275.75625L255.8625000000001 287.8875A9.375 9.375 0 0 0 270.8812500000001 285.45L280.2562500000001 266.7A9.375 9.375 0 0 0 281.25 262.5V37.5A9.375 9.375 0 0 0 280.25625 33.3L270.88125 14.55A9.375 9.375 0 0 0 255.88125 12.1125L243.75 24.24375L231.6375 12.1125A9.375 9.375 0 0 0 218.3625 12.1125L206.25 24.24375L194.1375 12.1125A9.375 9.375 0 0 0 180.8625 12.1125L168.75 24.24375L156.6375 12.1125A9.375 9.375 0 0 0 143.3625 12.1125L131.25 24.24375L119.1375 12.1125A9.375 9.375 0 0 0 105.8625 12.1125L93.75 24.24375L81.6375 12.1125A9.375 9.375 0 0 0 68.3625 12.1125L56.25 24.24375L44.1375 12.1125A9.375 9.375 0 0 0 29.11875 14.55L19.74375 33.3A9.375 9.375 0 0 0 18.75 37.5V262.5A9.375 9.375 0 0 0 19.74375 266.7L29.11875 285.45A9.375 9.375 0 0 0 36 290.5125zM40.06875 265.425L37.5 260.2875V39.7125L40.06875 34.575L49.63125 44.1375A9.375 9.375 0 0 0 62.8875 44.1375L75 32.00625L87.1125 44.11875A9.375 9.375 0 0 0 100.3875 44.11875L112.5 32.00625L124.6125 44.11875A9.375 9.375 0 0 0 137.8875 44.11875L150 32.00625L162.1125 44.11875A9.375 9.375 0 0 0 175.3875 44.11875L187.5 32.00625L199.6125000000001 44.11875A9.375 9.375 0 0 0 212.8875000000001 44.11875L225.0000000000001 32.00625L237.1125000000001 44.11875A9.375 9.375 0 0 0 250.3875000000001 44.11875L259.9312500000001 34.575L262.5000000000001 39.7125V260.2875L259.9312500000001 265.425L250.3687500000001 255.8625A9.375 9.375 0 0 0 237.1125000000001 255.8625L225 267.99375L212.8875 255.8625A9.375 9.375 0 0 0 199.6125 255.8625L187.5 267.99375L175.3875 255.8625A9.375 9.375 0 0 0 162.1125 255.8625L150 267.99375L137.8875 255.8625A9.375 9.375 0 0 0 124.6125 255.8625L112.5 267.99375L100.3875 255.8625A9.375 9.375 0 0 0 87.1125 255.8625L75 267.99375L62.8875 255.8625A9.375 9.375 0 0 0 49.6125 255.8625L40.06875 265.425zM56.25 215.625A9.375 9.375 0 0 0 65.625 225H178.125A9.375 9.375 0 1 0 178.125 206.25H65.625A9.375 9.375 0 0 0 56.25 215.625zM56.25 178.125A9.375 9.375 0 0 0 65.625 187.5H178.125A9.375 9.375 0 1 0 178.125 168.75H65.625A9.375 9.375 0 0 0 56.25 178.125zM56.25 140.625A9.375 9.375 0 0 0 65.625 150H178.125A9.375 9.375 0 1 0 178.125 131.25H65.625A9.375 9.375 0 0 0 56.25 140.625zM56.25 103.125A9.375 9.375 0 0 0 65.625 112.5H178.125A9.375 9.375 0 0 0 178.125 93.75H65.625A9.375 9.375 0 0 0 56.25 103.125zM206.25 215.625A9.375 9.375 0 0 0 215.625 225H234.375A9.375 9.375 0 0 0 234.375 206.25H215.625A9.375 9.375 0 0 0 206.25 215.625zM206.25 178.125A9.375 9.375 0 0 0 215.625 187.5H234.375A9.375 9.375 0 0 0 234.375 168.75H215.625A9.375 9.375 0 0 0 206.25 178.125zM206.25 140.625A9.375 9.375 0 0 0 215.625 150H234.375A9.375 9.375 0 0 0 234.375 131.25H215.625A9.375 9.375 0 0 0 206.25 140.625zM206.25 103.125A9.375 9.375 0 0 0 215.625 112.5H234.375A9.375 9.375 0 0 0 234.375 93.75H215.625A9.375 9.375 0 0 0 206.25 103.125z"

    Private originalLoadOrderParameters As OriginalLoadOrderParameters
    Private refundMethod As eRefundMethod
    ''' <summary>
    ''' This is a plain working list. The bound, filtered view lives apart in
    ''' _CurrentTransactionsListFiltered as an ObservableCollection, which raises the
    ''' collection-change events a List does not.
    ''' </summary>
    Private currentTransactionsList As List(Of CreditCardTransaction)
    ''' <summary>
    ''' The ChargeAmount setter reads this flag to choose between the bar tab label and the charge
    ''' amount label.
    ''' </summary>
    Private isBarTab As Boolean
    Private defaultBarTabAmount As Double

    Private openBarTabsListHideOpenPreAuths As Boolean

    ''' <summary>
    ''' Backing fields for the bindable properties. By the language rules they start as Nothing,
    ''' False or 0 until something assigns them.
    ''' </summary>
    Private _TransactionSelectedCommand As ICommand
    Private _IDEntryNumberPadCommand As ICommand
    Private _ChargeAmountNumberPadButtonCommand As ICommand
    Private _MainButtonCommand As ICommand
    Private _AutomaticCardSwipe As Boolean
    Private _CredomaticBatchSummary As CredomaticBatchSummary
    Private _CredomaticTransaction As CredomaticTransaction
    Private _ResponseBalanceDueIconData As String
    Private _ResponseBalanceDueBackground As String
    Private _SignatureSlipButtonSelection As eSignatureSlipType
    Private _SignatureSlipTypeButtonsVisible As Boolean
    Private _SignatureSlipType As eSignatureSlipType
    Private _BatchSummaryVisible As Boolean
    Private _BatchSummary As BatchSummary
    Private _DatacapBatchSummary As DatacapBatchSummary
    Private _ResponseBalanceDueVisible As Boolean
    Private _ResponseBalanceDueText As String
    Private _ReversalButtonVisible As Boolean
    Private _ReversalFromResponseButtonVisible As Boolean
    Private _BarTabPreset1 As Integer
    Private _BarTabPreset2 As Integer
    Private _BarTabPreset3 As Integer
    Private _BarTabPreset4 As Integer
    Private _BarTabPresetsVisible As Boolean
    Private _BatchButtonVisible As Boolean
    Private _AddTipButtonVisible As Boolean
    Private _RefundMethodVisible As Boolean
    Private _ResultsAddTipButtonVisible As Boolean
    Private _ZeroGratuitiesButtonVisible As Boolean
    Private _AddGratuityButtonText As String
    Private _ResponseFooterVisible As Boolean
    Private _PleaseWaitBackgroundColor As String
    Private _PleaseWaitForegroundColor As String
    Private _PleaseWaitArrowsVisible As Boolean
    Private _PleaseWaitCreditCardTerminalVisible As Boolean
    Private _VoiceAuthNumberPadText As String
    Private _VoiceAuthErrorVisible As Boolean
    Private _VoiceAuthNumberPadVisible As Boolean
    Private _NewDatacapBarTabId As Integer
    Private _VoidSaleMessageVisible As Boolean
    Private _TransactionsListVisible As Boolean
    Private _TransactionsListFilterIndex As Integer
    Private _TransactionsListFilterButtonVisible As Boolean
    Private _ChargeAmountHeaderText As String
    Private _ConfirmationProcessButtonText As String
    Private _IDEntryMiddleText As String
    Private _CurrentTransactionsListFiltered As ObservableCollection(Of CreditCardTransaction)
    Private _TransactionLogVisible As Boolean
    Private _TransactionLogText As String
    Private _SelectedRegularButtonId As Integer
    Private _SelectedManagerButtonId As Integer
    Private _ManagerButtonsVisible As Boolean
    Private _SaleButtonsVisible As Boolean
    Private _ResponseIconData As String
    Private _PleaseWaitVisible As Boolean
    Private _AddGratuityResponseButtonEnabled As Boolean
    Private _ResponseButtonsVisible As Boolean
    Private _ActiveCreditCardTransaction As CreditCardTransaction
    Private _IDEntryConfirmationTopHeaderText As String
    Private _IDEntryConfirmationCenterText As String
    Private _IDEntryConfirmationVisible As Boolean
    Private _IDEntryNumberPadErrorVisible As Boolean
    Private _IDEntryHeaderText As String
    Private _IDEntryTopHeaderText As String
    Private _IDEntryNumberPadText As String
    Private _IDEntryNumberPadVisible As Boolean
    Private _DataCapRequest As DatacapRequest
    Private _ChargeAmountNumberPadText As String
    Private _ResponseFooterText As String
    Private _OverrideDuplicateVisible As Boolean
    Private _TransactionResultHeaderText As String
    Private _ResponseVisible As Boolean
    Private _ResponseFieldText1 As String
    Private _ResponseFieldValue1 As String
    Private _ResponseFieldText2 As String
    Private _ResponseFieldValue2 As String
    Private _ResponseFieldText3 As String
    Private _ResponseFieldValue3 As String
    Private _ResponseFieldText4 As String
    Private _ResponseFieldValue4 As String
    Private _ResponseFieldText6 As String
    Private _ResponseFieldValue6 As String
    Private _ResponseFieldText7 As String
    Private _ResponseFieldValue7 As String
    Private _ResponseFieldText5 As String
    Private _ResponseFieldValue5 As String
    Private _ResponseFieldText8 As String
    Private _ResponseFieldValue8 As String
    Private _ResponseFieldText9 As String
    Private _ResponseFieldValue9 As String
    Private _ResponseFieldText10 As String
    Private _ResponseFieldValue10 As String
    Private _ResultsBackgroundColor As String
    Private _ResultsForegroundColor As String
    Private _CardSwipeVisible As Boolean
    Private _ChargeAmountErrorVisible As Boolean
    Private _ChargeAmountNumberPadVisible As Boolean
    Private _ChargeAmountText As String
    Private _CurrentOrder As Ticket
    ''' <summary>
    ''' SuggestivePromptTag scales CreditCardProcessingFees by 0.01, so the value is a percentage: 3
    ''' means three percent of the amount.
    ''' </summary>
    Private _CreditCardProcessingFees As Double
    ''' <summary>
    ''' When CreditCardProcessingFeeOnTips is True, gratuity suggestions are figured on the amount
    ''' plus the processing fee instead of on the amount alone.
    ''' </summary>
    Private _CreditCardProcessingFeeOnTips As Boolean
    Private _ProcessingFeeMessage As String
    ''' <summary>
    ''' These are four gratuity percentages. SuggestivePromptTag includes only those above zero, in
    ''' order 1 to 4, and emits nothing when all four are zero.
    ''' </summary>
    Private _DatacapGratuityPrompt1 As Integer
    Private _DatacapGratuityPrompt2 As Integer
    Private _DatacapGratuityPrompt3 As Integer
    Private _DatacapGratuityPrompt4 As Integer

    ''' <summary>
    ''' Returns the terminal identifier with surrounding spaces trimmed, or String.Empty when it is
    ''' blank, so callers never receive a whitespace-only value. Any exception is logged and also
    ''' yields String.Empty.
    ''' </summary>
    Private Function DCDirectTerminalId() As String
        Try
            Dim terminalId = ""

            ' The length of the trimmed text separates a blank or all-space identifier from a real
            ' one.
            If Len(Trim(terminalId)) > 0 Then
                terminalId = Trim(terminalId)
            Else
                terminalId = String.Empty
            End If
            Return terminalId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Appends the running app version, read from Xamarin.Essentials VersionTracking, to a fixed
    ''' label. If reading the version throws, the error is logged and a fixed fallback label is
    ''' returned, so the caller still gets a non-empty value.
    ''' </summary>
    Private Function PosPackageId() As String
        Try
            Return "ZenraRex for Android " & Xamarin.Essentials.VersionTracking.CurrentVersion
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ZenraRex Android 1.0"
        End Try
    End Function

    ''' <summary>
    ''' Builds a two-line XML fragment: a Gratuity element set to SuggestivePrompt and a
    ''' GratuitySuggestions element holding comma-separated percent:amount pairs. Each line ends
    ''' with Environment.NewLine. It returns String.Empty when no prompt is set, or on any
    ''' exception, which is logged.
    ''' </summary>
    Private Function SuggestivePromptTag(ByVal amount As Double) As String
        Try
            Dim result As String
            Dim thisString As String = ""
            Dim returnString As String = "<Gratuity>SuggestivePrompt</Gratuity>" & Environment.NewLine
            returnString &= "<GratuitySuggestions>{0}</GratuitySuggestions>" & Environment.NewLine
            ' The check comes after the template is built but before any arithmetic. With all four
            ' prompts at zero, no fragment is emitted and nothing is computed.
            If DatacapGratuityPrompt1 = 0 AndAlso DatacapGratuityPrompt2 = 0 AndAlso DatacapGratuityPrompt3 = 0 AndAlso DatacapGratuityPrompt4 = 0 Then Return String.Empty
            ' This holds a money amount, not a rate: the fee percentage applied to the charge.
            ' Example: amount 50.00 with fees 3 and fee-on-tips on gives 1.50; with fee-on-tips
            ' off it is 0.
            Dim processingFeePercentage As Double = If(CreditCardProcessingFeeOnTips, CreditCardProcessingFees * 0.01 * amount, 0.00)
            ' Each positive prompt appends "P%:tip," where tip = (amount + fee) × P / 100, rounded
            ' to two decimals by FormatNumber. In the example, prompt 18 gives 51.50 × 0.18 =
            ' 9.27, so "18%:9.27,", and prompt 20 gives "20%:10.30,". Prompts that are zero or
            ' negative are skipped.
            If DatacapGratuityPrompt1 > 0 Then
                thisString = thisString & DatacapGratuityPrompt1.ToString & "%:" & FormatNumber((amount + processingFeePercentage) * DatacapGratuityPrompt1 * 0.01, 2).ToString & ","
            End If
            If DatacapGratuityPrompt2 > 0 Then
                thisString = thisString & DatacapGratuityPrompt2.ToString & "%:" & FormatNumber((amount + processingFeePercentage) * DatacapGratuityPrompt2 * 0.01, 2).ToString & ","
            End If
            If DatacapGratuityPrompt3 > 0 Then
                thisString = thisString & DatacapGratuityPrompt3.ToString & "%:" & FormatNumber((amount + processingFeePercentage) * DatacapGratuityPrompt3 * 0.01, 2).ToString & ","
            End If
            If DatacapGratuityPrompt4 > 0 Then
                thisString = thisString & DatacapGratuityPrompt4.ToString & "%:" & FormatNumber((amount + processingFeePercentage) * DatacapGratuityPrompt4 * 0.01, 2).ToString & ","
            End If
            ' Left drops the trailing comma, then Replace puts the list into the {0} placeholder
            ' by plain text substitution, not String.Format. If no prompt is positive but not all
            ' are zero, thisString is empty and Len - 1 is -1. Left then throws ArgumentException,
            ' and the catch returns String.Empty.
            result = Replace(returnString, "{0}", Left(thisString, Len(thisString) - 1))
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The setter skips storing and notifying when the value is unchanged, so bindings see
    ''' PropertyChanged only on real changes.
    ''' </summary>
    Public Property DownloadParametersButtonVisible As Boolean
        Get
            Return _DownloadParametersButtonVisible
        End Get
        Set(value As Boolean)
            If _DownloadParametersButtonVisible = value Then Return
            _DownloadParametersButtonVisible = value
            OnPropertyChanged(NameOf(DownloadParametersButtonVisible))
        End Set
    End Property
    ''' <summary>
    ''' Each backing field is declared after its property. VB lets a class member be used before its
    ''' declaration, so the order has no effect.
    ''' </summary>
    Private _DownloadParametersButtonVisible As Boolean

    Public Property IDEntryConfirmationMessageText As String
        Get
            Return _IDEntryConfirmationMessageText
        End Get
        Set(value As String)
            ' The ordinal comparison is case-sensitive, so a change in letter case alone still
            ' raises PropertyChanged. Nothing equals Nothing, but Nothing and an empty string
            ' differ, so switching between the two does notify.
            If String.Equals(_IDEntryConfirmationMessageText, value, StringComparison.Ordinal) Then Return
            _IDEntryConfirmationMessageText = value
            OnPropertyChanged(NameOf(IDEntryConfirmationMessageText))
        End Set
    End Property
    Private _IDEntryConfirmationMessageText As String

    Public Property ManagerFunction As eManagerFunction
        Get
            Return _ManagerFunction
        End Get
        Set(value As eManagerFunction)
            ' Enum values compare by their underlying number, so reassigning the current function
            ' is a no-op with no notification.
            If _ManagerFunction = value Then Return
            _ManagerFunction = value
            OnPropertyChanged(NameOf(ManagerFunction))
        End Set
    End Property
    Private _ManagerFunction As eManagerFunction

    Private _chargeAmount As Double
    ''' <summary>
    ''' Setting the amount also rewrites ChargeAmountText. With isBarTab set, the label is the
    ''' currency-formatted amount followed by " BAR TAB"; otherwise "CHARGE AMOUNT " comes before
    ''' the amount. The label is refreshed only when the amount actually changes, so isBarTab must
    ''' be set before the amount is assigned; changing isBarTab alone leaves the old label in place.
    ''' </summary>
    Public Property ChargeAmount As Double
        Set(value As Double)
            ' This is an exact Double comparison. Assigning 25.0 twice returns here the second
            ' time, without touching the label or raising a notification.
            If _chargeAmount = value Then Return
            _chargeAmount = value
            If isBarTab Then
                ' FormatCurrency follows the current regional settings for symbol, separators and
                ' decimals, so the label's look depends on the device culture.
                ChargeAmountText = FormatCurrency(ChargeAmount) & " BAR TAB"
            Else
                ChargeAmountText = "CHARGE AMOUNT " & FormatCurrency(ChargeAmount)
            End If
            OnPropertyChanged(NameOf(ChargeAmount))
        End Set
        Get
            Return _chargeAmount
        End Get
    End Property

    Public Property VoiceAuthNumberPadButtonCommand As ICommand
        Get
            Return _VoiceAuthNumberPadButtonCommand
        End Get
        Set(value As ICommand)
            ' Object.Equals treats two Nothing values as equal and otherwise defers to the
            ' command's own Equals. Assigning the same command instance again therefore does not
            ' re-notify.
            If Object.Equals(_VoiceAuthNumberPadButtonCommand, value) Then Return
            _VoiceAuthNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(VoiceAuthNumberPadButtonCommand))
        End Set
    End Property
    Private _VoiceAuthNumberPadButtonCommand As ICommand

End Class
End Namespace
