' Holds the backing state of a payment-settling screen's view model (panel visibility flags,
' display texts, entry modes, preset amounts, payment-method and customer-account lists, and bound
' commands) together with two gift card helpers for GIFTePay. GIFTePayPrintStatus reads the
' balance and amount from response fields 6 and 7, then sends them with the card number and
' response fields 3 and 5 to Dataservice.HttpClient for printing. SaveGIFTePayResponse copies a
' GIFTePayResponse into a GiftCardServerLog, taking the account number from CardNumberText, and
' saves it through the same client. Both helpers read screen state, so CardNumberText and the
' response field values must already be filled before either is called. Both log exceptions with
' WriteErrorLog instead of rethrowing them.
Imports LormeTia
Imports NormeVia.Services
Imports NormeVia.ViewModels.Base
Imports System.Windows.Input
Imports Xamarin.Forms
Imports System.Runtime.CompilerServices
Imports Xamarin.Essentials
Imports Newtonsoft.Json
Imports LormeTia.Enums
Imports NormeVia.Services.Pax
Imports CloudClient
Imports System.Collections.ObjectModel
Imports Syncfusion.XForms.PopupLayout
Imports PosExtensions
Imports HttpClientAPI
Imports SettingsHelpers
Imports System.Windows
Imports Microsoft.AppCenter.Analytics



Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel
#Region "Fields"

    ''' <summary>
    ''' Each Boolean ending in Visible backs a property that shows or hides one panel, message or
    ''' error hint of the screen, and all of them start as False.
    ''' </summary>
    Private _PrintAccountSummaryEnabled As Boolean
    Private _IDEnteredErrorVisible As Boolean
    Private _PaymentMethodsVisible As Boolean
    Private _PleaseWaitCreditCardTerminalVisible As Boolean
    Private _SplitEvenVisible As Boolean
    Private _CloudServiceErrorVisible As Boolean
    Private _WaitingForDeviceVisible As Boolean
    Private _GIFTePayTryAgainVisible As Boolean
    Private _NETePayGiftCardMethodVisible As Boolean
    Private _ResponseButtonsVisible As Boolean
    Private _OverrideDuplicateVisible As Boolean
    Private _ResponseVisible As Boolean
    Private _PleaseWaitVisible As Boolean
    Private _CustomerAccountTransactionTotalErrorVisible As Boolean
    Private _CustomerAccountTransactionVisible As Boolean
    Private _CustomerAccountsVisible As Boolean
    Private _CustomerAccountTransactionAmountErrorVisible As Boolean
    Private _TransactionsVisible As Boolean
    Private _AmountTenderedErrorVisible As Boolean
    Private _ForeignExchangeCompleteVisible As Boolean
    Private _GiftCardCompleteVisible As Boolean
    Private _ManualCreditAmountErrorVisible As Boolean
    Private _CustomPaymentAmountErrorVisible As Boolean
    Private _ManualCreditAuthCodeErrorVisible As Boolean
    Private _ChequeAmountErrorVisible As Boolean
    Private _ForeignCurrencyVisible As Boolean

    ''' <summary>
    ''' The four manual credit preset flags pair by number with the _CreditManualPresetNText and
    ''' _CreditManualPresetNSelected fields further down.
    ''' </summary>
    Private _CreditManualPreset1Visible As Boolean
    Private _CreditManualPreset2Visible As Boolean
    Private _CreditManualPreset3Visible As Boolean
    Private _CreditManualPreset4Visible As Boolean

    ''' <summary>
    ''' The six general preset flags pair by number with the _PresetNValue and _PresetNText fields,
    ''' which keep a numeric amount and its display text separately.
    ''' </summary>
    Private _AccountSummaryVisible As Boolean
    Private _Preset1Visible As Boolean
    Private _Preset2Visible As Boolean
    Private _Preset3Visible As Boolean
    Private _Preset4Visible As Boolean
    Private _Preset5Visible As Boolean
    Private _Preset6Visible As Boolean
    Private _OrderSummaryVisible As Boolean
    Private _AmountTenderedVisible As Boolean
    Private _CreditManualVisible As Boolean
    Private _EnterIDVisible As Boolean
    Private _CustomPaymentMethodVisible As Boolean
    Private _ChequeVisible As Boolean
    Private _FinishUpVisible As Boolean
    Private _CustomPaymentCurrencyFieldErrorVisible As Boolean
    Private _CustomPaymentTextFieldErrorVisible As Boolean
    Private _CustomPaymentTotalAmountFieldErrorVisible As Boolean

    ''' <summary>
    ''' This flag has no leading underscore, unlike most fields here, so it has to be matched
    ''' exactly when it is searched for.
    ''' </summary>
    Private limitManualCreditTransactionAmount As Boolean
    Private _disableArchivedOrderRecall As Boolean

    Private _creditManualGratuityText As String
    Private _customerAccountsFilterText As String
    Private _giftCardPaymentPresetAmount As Boolean
    Private _giftCardsNeverExpire As Boolean


    ''' <summary>
    ''' An Integer that starts at 0 until it is assigned.
    ''' </summary>
    Private _numberPadInputLimit As Integer
    ''' <summary>
    ''' Every known payment type, kept apart from _PaymentMethodsCurrentUser, which is an
    ''' ObservableCollection so bound views see it change.
    ''' </summary>
    Private _paymentMethodsAll As List(Of TransactionType)
    ''' <summary>
    ''' These enum fields record which sub-step the manual credit and custom payment panels are in.
    ''' </summary>
    Private _manualCreditMode As eSettleScreenManualCreditMode
    Private customPaymentMode As eSettleScreenCustomPaymentMode
    Private wedgeScannerTerminator As String
    ''' <summary>
    ''' A GridLength, the layout type the UI framework uses for row heights.
    ''' </summary>
    Private _ResponseVoidRowHeight As GridLength


    ''' <summary>
    ''' Customer accounts are kept as an "All" list and a "Filtered" list, both plain List(Of
    ''' CustomerAccount), next to the filter text field declared above.
    ''' </summary>
    Private _CustomerAccountsListAll As List(Of CustomerAccount)
    Private _CustomerAccountsListFiltered As List(Of CustomerAccount)
    ''' <summary>
    ''' These lists are ObservableCollections, so adding or removing items notifies bound views
    ''' without replacing the whole collection.
    ''' </summary>
    Private _ForeignCurrencyList As ObservableCollection(Of ForeignCurrency)
    Private _TransactionsList As ObservableCollection(Of Transaction)
    Private _PaymentMethodsCurrentUser As ObservableCollection(Of TransactionType)


    ''' <summary>
    ''' Command backing fields, one for each kind of button press the screen handles, such as number
    ''' pads, method selection and transaction void or complete.
    ''' </summary>
    Private _MainButtonCommand As ICommand
    Private _CustomerAccountTransactionNumberPadButtonCommand As ICommand
    Private _CustomerAccountDetailsCommand As ICommand
    Private _CustomerAccountSelectedCommand As ICommand
    Private _ForeignCurrencySelectedCommand As ICommand
    Private _TransactionVoidCancelCommand As ICommand
    Private _TransactionVoidConfirmCommand As ICommand
    Private _TransactionVoidCommand As ICommand
    Private _TransactionCompleteCommand As ICommand
    Private _ChequeNumberPadButtonCommand As ICommand
    Private _CustomPaymentNumberPadCommand As ICommand
    Private _CreditManualNumberPadButtonCommand As ICommand
    Private _IDEntryNumberPadCommand As ICommand
    Private _ChangePaymentMethodCommand As ICommand
    Private _AmountTenderedNumberPadButtonCommand As ICommand
    Private _PaymentMethodSelectedCommand As ICommand
    Private _SplitEvenCountText As String
    Private _SplitEvenBalanceDueText As String
    Private _RecallButtonEnabled As Boolean
    Private _CreditManualEnterButtonEnabled As Boolean
    Private _LoyaltyCardInfo As LoyaltyCard
    Private _CardNumberText As String
    Private _ResponseIconData As String
    Private _ResponseFooterText As String
    Private _TransactionResultHeaderText As String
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
    Private _ResultsBackgroundColor As String
    Private _ResultsForegroundColor As String
    Private _CustomerAccountTransactionTotalWithGratuityText As String
    Private _CustomerAccountTransactionAmountBackground As String
    Private _CustomerAccountTransactionGratuityBackground As String
    ''' <summary>
    ''' These fields track which entry field is active, the text of each field and its background,
    ''' and the same pattern repeats for the cheque, manual credit and custom payment panels.
    ''' </summary>
    Private _CustomerAccountTransactionMode As eSettleScreenCustomerAccountTransactionMode
    Private _CustomerAccountTransactionAmountText As String
    Private _CustomerAccountTransactionGratuityText As String
    Private _CustomerAccountTransactionHeaderText As String
    Private _SelectedCustomerAccount As CustomerAccount
    Private _PoleDisplayMessageTop As String
    Private _PoleDisplayMessageBottom As String
    Private _PoleDisplayDefaultText As Boolean
    Private _PaymentMethodsEnabled As Boolean
    ''' <summary>
    ''' Caps on the amount tendered for gift card and loyalty card payments, kept as Double like the
    ''' other money amounts here.
    ''' </summary>
    Private _GiftCardMaximumAmountTendered As Double
    Private _LoyaltyCardMaximumAmountTendered As Double
    Private _AmountTenderedPresetsEnabled As Boolean
    Private _SelectedForeignCurrencySymbol As String
    Private _SelectedForeignCurrencyAmountTenderedForeign As String
    Private _SelectedForeignCurrencyAmountTenderedLocal As String
    ''' <summary>
    ''' The selected foreign currency keeps its id, name and rate as typed values and its amounts as
    ''' display strings.
    ''' </summary>
    Private _SelectedForeignCurrencyId As Integer
    Private _SelectedForeignCurrencyName As String
    Private _SelectedForeignCurrencyExchangeRate As Double
    Private _SelectedForeignCurrencyChangeDueLocal As String
    Private _SelectedForeignCurrencyChangeDueForeign As String
    Private _TransactionButtonEnabled As Boolean
    Private _ChangeDueBackground As String
    Private _ForeignExchangeCurrencyText As String
    Private _ForeignExchangeRateText As String
    Private _ForeignExchangeChangeDueForeignText As String
    Private _ForeignExchangeChangeDueLocalText As String
    Private _GiftCardPreviousText As String
    Private _GiftCardDeductedText As String
    Private _GiftCardRemainingText As String
    Private _AdditionalPaymentEnabled As Boolean
    Private _AmountTenderedText As String
    Private _AmountTenderedCompleteText As String
    Private _ChangeDueCompleteText As String
    Private _ChequeMode As eSettleScreenChequeMode
    Private _ChequeHeaderText As String
    Private _ChequeNumberBackground As String
    Private _ChequeNumberText As String
    Private _ChequeGratuityBackground As String
    Private _ChequeGratuityText As String
    Private _ChequeTotalBackground As String
    Private _ChequeTotalText As String
    Private _ManualCreditRequireAuthCode As Boolean
    Private _CustomPaymentHeaderText As String
    Private _CreditManualHeaderText As String
    Private _CreditManualAuthCodeText As String
    Private _CreditManualTotalText As String
    Private _CreditManualAuthCodeBackground As String
    Private _CreditManualGratuityBackground As String
    Private _CreditManualTotalBackground As String
    Private _CreditManualPreset1Text As String
    Private _CreditManualPreset2Text As String
    Private _CreditManualPreset3Text As String
    Private _CreditManualPreset4Text As String

    Private _CreditManualPreset1Selected As Boolean
    Private _CreditManualPreset2Selected As Boolean
    Private _CreditManualPreset3Selected As Boolean
    Private _CreditManualPreset4Selected As Boolean
    Private _PaymentDetailsBackground As String
    Private _PaymentDetailsHeaderText As String
    Private _PaymentDetailsRow1HeaderText As String
    Private _PaymentDetailsRow1DetailsText As String
    Private _PaymentDetailsRow2HeaderText As String
    Private _PaymentDetailsRow2DetailsText As String
    Private _PaymentDetailsRow3HeaderText As String
    Private _PaymentDetailsRow3DetailsText As String
    Private _PaymentDetailsRow4HeaderText As String
    Private _PaymentDetailsRow4DetailsText As String
    Private _PaymentDetailsRow5HeaderText As String
    Private _PaymentDetailsRow5DetailsText As String
    Private _IDEnteredText As String
    Private _Preset1Value As Double
    Private _Preset1Text As String
    Private _Preset2Value As Double
    Private _Preset2Text As String
    Private _Preset3Value As Double
    Private _Preset3Text As String
    Private _Preset4Value As Double
    Private _Preset4Text As String
    Private _Preset5Value As Double
    Private _Preset5Text As String
    Private _Preset6Value As Double
    Private _Preset6Text As String
    Private _NextCurrencyAmountText As String
    Private _SelectedTransactionType As TransactionType
    Private _AmountTenderedEnterAmountText As String
    Private _AmountTenderedAmountValueText As String
    Private _AmountTenderedHeaderText As String
    Private _SelectedPaymentMethodIcon As String
    Private _SelectedPaymentMethodHeaderText As String
    Private _SelectedPaymentMethodEnterIDText As String


    ''' <summary>
    ''' The entered amount is kept as a Double, while most amounts shown on screen are kept as
    ''' preformatted strings.
    ''' </summary>
    Private _AmountEnteredValue As Double
    Private _CurrentOrder As Ticket
    Private _CashDiscountAmount As Double
    Private _BalanceDueCashDiscount As String
    Private _CreditSurchargeAmount As Double
    Private _ChangeDueCashDiscountText As String
    Private _CustomPaymentTextField As String
    Private _CustomPaymentTotalField As String
    Private _customPaymentCurrencyField As String
    Private _CustomPaymentCurrencyFieldBackground As String
    Private _CustomPaymentTextFieldBackground As String
    Private _CustomPaymentTotalFieldBackground As String
    ''' <summary>
    ''' Two constant path-data strings for the response icon, stored as String like
    ''' _ResponseIconData.
    ''' </summary>
    Private Const ResponseIconCheckMark As String = "M377.604,214.733c-46.756,0-84.659,37.903-84.659,84.658c0,46.756,37.903,84.66,84.659,84.66 s84.659-37.904,84.659-84.66C462.263,252.636,424.359,214.733,377.604,214.733z M363.2,344.992l-39.997-40.008l17.03-17.035 l22.967,22.973l53.021-53.021l17.038,17.027L363.2,344.992z M424.655,182.116H49.737V157.95c0-16.568,13.432-30,30-30h314.918 c16.568,0,30,13.432,30,30V182.116z M296.527,380.467c-21.656-21.656-33.583-50.449-33.583-81.076 c0-24.225,7.47-47.301,21.308-66.608H49.737v120.167c0,16.568,13.432,30,30,30h219.358 C298.23,382.135,297.371,381.311,296.527,380.467z M167.405,331.949H95.737v-19h71.668V331.949z M227.905,292.449H95.737v-19 h132.168V292.449z "
    Private Const ResponseIconError As String = "M424.654,182.116H49.736V157.95c0-16.568,13.432-30,30-30h314.918c16.568,0,30,13.432,30,30 V182.116z M296.527,380.468c-21.656-21.656-33.584-50.451-33.584-81.076c0-24.227,7.471-47.303,21.309-66.609H49.736V352.95 c0,16.568,13.432,30,30,30h219.359C298.23,382.136,297.371,381.312,296.527,380.468z M167.404,331.95H95.736v-19h71.668V331.95z M227.904,292.45H95.736v-19h132.168V292.45z M377.604,214.733c-46.754,0-84.66,37.902-84.66,84.66 c0,46.754,37.906,84.656,84.66,84.656c46.756,0,84.66-37.902,84.66-84.656C462.264,252.636,424.359,214.733,377.604,214.733z M409.711,349.755l-31.695-31.693l-31.695,31.695l-17.023-17.033l31.689-31.693l-31.693-31.689l17.033-17.023l31.688,31.682 l31.682-31.686l17.037,17.025l-31.688,31.691l31.693,31.686L409.711,349.755z"


#End Region

#Region "GiftCard Methods"

#Region "GIFTePay"
    ''' <summary>
    ''' Sends a GIFTePay balance print built from the values currently shown in the response fields,
    ''' not from a response object.
    ''' </summary>
    Private Sub GIFTePayPrintStatus()
        Try
            Dim GiftCardBalance As Double = 0
            Dim GiftCardAmount As Double = 0

            ' IsNumeric guards each CDbl, so a field that is Nothing, empty or non-numeric becomes
            ' 0 instead of throwing. For example, "12.50" gives 12.5 and "n/a" gives 0.
            GiftCardBalance = If(IsNumeric(ResponseFieldValue6), CDbl(ResponseFieldValue6), 0)
            GiftCardAmount = If(IsNumeric(ResponseFieldValue7), CDbl(ResponseFieldValue7), 0)

            ' The amount goes in as the first argument and the balance as the second, which is the
            ' reverse of the order they were read above. Fields 3 and 5 and the card number are
            ' passed as raw strings, and the tran code is always ActiveCard whatever transaction
            ' produced the response.
            Dataservice.HttpClient.PrintGIFTePayBalance(GiftCardAmount, GiftCardBalance, CardNumberText, ResponseFieldValue3, ResponseFieldValue5, eGIFTePayTranCode.ActiveCard)
        Catch ex As Exception
            ' A failed print is logged only and the caller gets no signal, so the screen carries
            ' on as if the print was sent.
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one gift card server log record from a GIFTePay response and saves it through
    ''' Dataservice.HttpClient.
    ''' </summary>
    Private Sub SaveGIFTePayResponse(response As GIFTePayResponse)
        Try
            Dim GiftCardServerLog As New GiftCardServerLog

            ' The account number comes from the screen's CardNumberText, not from the response, so
            ' it must still hold the card that was used when this runs.
            GiftCardServerLog.AcctNo = CardNumberText

            ' CInt throws on text that cannot convert to an integer, such as "abc". The exception
            ' jumps to the Catch, so nothing is saved. A decimal such as "7.5" is rounded to an
            ' even integer, giving 8.
            GiftCardServerLog.OperatorID = CInt(response.OperatorID)
            ' TranCode, RefNo, SequenceNo and AuthCode are copied as they are, with no conversion.
            GiftCardServerLog.TranCode = response.TranCode
            GiftCardServerLog.RefNo = response.RefNo
            ' InvoiceNo goes through the same CInt conversion, so a non-integer invoice number
            ' also stops the save.
            GiftCardServerLog.InvNo = CInt(response.InvoiceNo)
            GiftCardServerLog.SequenceNo = response.SequenceNo
            GiftCardServerLog.AuthCode = response.AuthCode
            ' CDbl parses by the current culture, so "10,50" and "10.50" can give different values
            ' on different device settings. Empty text throws, and the exception ends the save.
            GiftCardServerLog.Amount = CDbl(response.AmountPurchase)
            GiftCardServerLog.Balance = CDbl(response.AmountBalance)

            ' This line is reached only when every conversion above succeeded, so a record is
            ' either saved whole or not sent at all.
            Dataservice.HttpClient.SaveGiftCardServerLog(GiftCardServerLog)
        Catch ex As Exception
            ' Conversion and save errors both end up here and are only logged, so the caller
            ' cannot tell whether the log was stored.
            WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#End Region


End Class
End Namespace
