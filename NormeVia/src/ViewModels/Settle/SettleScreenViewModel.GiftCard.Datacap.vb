' Holds the settle screen's Boolean panel and error flags, and shows or starts gift card payments.
' Each flag property keeps its value in a backing field and calls OnPropertyChanged only when the
' new value differs, so bindings hear only real changes. ShowGIFTePayResponse turns a gift card
' response into the shared result panel and picks the approved, partial or error colours, icon and
' buttons. GiftCardTransactionProcessCloud builds a cloud gift card sale from the entered card
' data and the tendered amount. The two methods share PleaseWaitVisible: the builder raises it
' first, and the response method lowers it only after its status branch has run.
Imports LormeTia
Imports CloudClient
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensions.Utilities
Imports PosExtensions.Utilities.MiscUtilities
Imports SettingsHelpers

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Each flag property below follows the same compare-then-notify pattern. Assigning the value a
    ''' flag already holds returns early, so no PropertyChanged event fires and bound views do not
    ''' refresh for a no-op assignment.
    ''' </summary>
    Public Property PrintAccountSummaryEnabled As Boolean
        Get
            Return _PrintAccountSummaryEnabled
        End Get
        Set(ByVal value As Boolean)
            ' This early return is what keeps repeated assignments, such as setting a panel hidden
            ' twice in a row, from raising duplicate notifications.
            If _PrintAccountSummaryEnabled = value Then
                Return
            End If
            _PrintAccountSummaryEnabled = value
            ' NameOf ties the event's property name to the declared name, so renaming the property
            ' cannot leave the notification pointing at a name the view no longer binds to.
            OnPropertyChanged(NameOf(PrintAccountSummaryEnabled))
        End Set
    End Property


    Public Property IDEnteredErrorVisible As Boolean
        Get
            Return _IDEnteredErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _IDEnteredErrorVisible = value Then
                Return
            End If
            _IDEnteredErrorVisible = value
            OnPropertyChanged(NameOf(IDEnteredErrorVisible))
        End Set
    End Property

    Public Property PaymentMethodsVisible As Boolean
        Get
            Return _PaymentMethodsVisible
        End Get
        Set(ByVal value As Boolean)
            If _PaymentMethodsVisible = value Then
                Return
            End If
            _PaymentMethodsVisible = value
            OnPropertyChanged(NameOf(PaymentMethodsVisible))
        End Set
    End Property

    ''' <summary>
    ''' This flag is separate from PleaseWaitVisible, and neither gift card method in this class
    ''' part changes it. A gift card wait is shown only through PleaseWaitVisible.
    ''' </summary>
    Public Property PleaseWaitCreditCardTerminalVisible As Boolean
        Get
            Return _PleaseWaitCreditCardTerminalVisible
        End Get
        Set(ByVal value As Boolean)
            If _PleaseWaitCreditCardTerminalVisible = value Then
                Return
            End If
            _PleaseWaitCreditCardTerminalVisible = value
            OnPropertyChanged(NameOf(PleaseWaitCreditCardTerminalVisible))
        End Set
    End Property

    Public Property SplitEvenVisible As Boolean
        Get
            Return _SplitEvenVisible
        End Get
        Set(ByVal value As Boolean)
            If _SplitEvenVisible = value Then
                Return
            End If
            _SplitEvenVisible = value
            OnPropertyChanged(NameOf(SplitEvenVisible))
        End Set
    End Property

    ''' <summary>
    ''' GiftCardTransactionProcessCloud does not raise this flag. Any exception it meets only goes
    ''' to the error log.
    ''' </summary>
    Public Property CloudServiceErrorVisible As Boolean
        Get
            Return _CloudServiceErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CloudServiceErrorVisible = value Then
                Return
            End If
            _CloudServiceErrorVisible = value
            OnPropertyChanged(NameOf(CloudServiceErrorVisible))
        End Set
    End Property

    Public Property WaitingForDeviceVisible As Boolean
        Get
            Return _WaitingForDeviceVisible
        End Get
        Set(ByVal value As Boolean)
            If _WaitingForDeviceVisible = value Then
                Return
            End If
            _WaitingForDeviceVisible = value
            OnPropertyChanged(NameOf(WaitingForDeviceVisible))
        End Set
    End Property

    ''' <summary>
    ''' ShowGIFTePayResponse sets this True for every non-approved status and False for an approved
    ''' one. It is always the opposite of ResponseButtonsVisible for the same response.
    ''' </summary>
    Public Property GIFTePayTryAgainVisible As Boolean
        Get
            Return _GIFTePayTryAgainVisible
        End Get
        Set(ByVal value As Boolean)
            If _GIFTePayTryAgainVisible = value Then
                Return
            End If
            _GIFTePayTryAgainVisible = value
            OnPropertyChanged(NameOf(GIFTePayTryAgainVisible))
        End Set
    End Property

    Public Property NETePayGiftCardMethodVisible As Boolean
        Get
            Return _NETePayGiftCardMethodVisible
        End Get
        Set(ByVal value As Boolean)
            If _NETePayGiftCardMethodVisible = value Then
                Return
            End If
            _NETePayGiftCardMethodVisible = value
            OnPropertyChanged(NameOf(NETePayGiftCardMethodVisible))
        End Set
    End Property

    ''' <summary>
    ''' This is the counterpart of GIFTePayTryAgainVisible. An approved gift card result, full or
    ''' partial, shows these buttons, and any other status hides them in favour of the retry
    ''' control.
    ''' </summary>
    Public Property ResponseButtonsVisible As Boolean
        Get
            Return _ResponseButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _ResponseButtonsVisible = value Then
                Return
            End If
            _ResponseButtonsVisible = value
            OnPropertyChanged(NameOf(ResponseButtonsVisible))
        End Set
    End Property

    ''' <summary>
    ''' ShowGIFTePayResponse does not touch this flag, so whatever value it held before a gift card
    ''' response remains after it.
    ''' </summary>
    Public Property OverrideDuplicateVisible As Boolean
        Get
            Return _OverrideDuplicateVisible
        End Get
        Set(ByVal value As Boolean)
            If _OverrideDuplicateVisible = value Then
                Return
            End If
            _OverrideDuplicateVisible = value
            OnPropertyChanged(NameOf(OverrideDuplicateVisible))
        End Set
    End Property

    ''' <summary>
    ''' ShowGIFTePayResponse makes the result panel visible for any response it finishes handling,
    ''' approved or declined. It hides the panel when TextResponse contains "ABORTED". If that
    ''' method throws first, this flag keeps its previous value.
    ''' </summary>
    Public Property ResponseVisible As Boolean
        Get
            Return _ResponseVisible
        End Get
        Set(ByVal value As Boolean)
            If _ResponseVisible = value Then
                Return
            End If
            _ResponseVisible = value
            OnPropertyChanged(NameOf(ResponseVisible))
        End Set
    End Property

    ''' <summary>
    ''' GiftCardTransactionProcessCloud raises this before it parses anything. ShowGIFTePayResponse
    ''' lowers it only after the status branch. An exception in either method before those lines
    ''' leaves the flag at its last value.
    ''' </summary>
    Public Property PleaseWaitVisible As Boolean
        Get
            Return _PleaseWaitVisible
        End Get
        Set(ByVal value As Boolean)
            If _PleaseWaitVisible = value Then
                Return
            End If
            _PleaseWaitVisible = value
            OnPropertyChanged(NameOf(PleaseWaitVisible))
        End Set
    End Property

    ''' <summary>
    ''' This is one of two customer account transaction error flags, separate from
    ''' CustomerAccountTransactionAmountErrorVisible. The customer account selection code does not
    ''' change either flag.
    ''' </summary>
    Public Property CustomerAccountTransactionTotalErrorVisible As Boolean
        Get
            Return _CustomerAccountTransactionTotalErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomerAccountTransactionTotalErrorVisible = value Then
                Return
            End If
            _CustomerAccountTransactionTotalErrorVisible = value
            OnPropertyChanged(NameOf(CustomerAccountTransactionTotalErrorVisible))
        End Set
    End Property


    ''' <summary>
    ''' CustomerAccountSelectedClicked sets this True in the same step as it sets
    ''' CustomerAccountsVisible False, which swaps the account list for the transaction entry panel.
    ''' </summary>
    Public Property CustomerAccountTransactionVisible As Boolean
        Get
            Return _CustomerAccountTransactionVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomerAccountTransactionVisible = value Then
                Return
            End If
            _CustomerAccountTransactionVisible = value
            OnPropertyChanged(NameOf(CustomerAccountTransactionVisible))
        End Set
    End Property

    ''' <summary>
    ''' This is set False when an account is picked, by a tap or by a matching scanned barcode. An
    ''' unknown barcode exits before this point, so the list stays as it was.
    ''' </summary>
    Public Property CustomerAccountsVisible As Boolean
        Get
            Return _CustomerAccountsVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomerAccountsVisible = value Then
                Return
            End If
            _CustomerAccountsVisible = value
            OnPropertyChanged(NameOf(CustomerAccountsVisible))
        End Set
    End Property

    Public Property CustomerAccountTransactionAmountErrorVisible As Boolean
        Get
            Return _CustomerAccountTransactionAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomerAccountTransactionAmountErrorVisible = value Then
                Return
            End If
            _CustomerAccountTransactionAmountErrorVisible = value
            OnPropertyChanged(NameOf(CustomerAccountTransactionAmountErrorVisible))
        End Set
    End Property

    Public Property TransactionsVisible As Boolean
        Get
            Return _TransactionsVisible
        End Get
        Set(ByVal value As Boolean)
            If _TransactionsVisible = value Then
                Return
            End If
            _TransactionsVisible = value
            OnPropertyChanged(NameOf(TransactionsVisible))
        End Set
    End Property

    Public Property AmountTenderedErrorVisible As Boolean
        Get
            Return _AmountTenderedErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _AmountTenderedErrorVisible = value Then
                Return
            End If
            _AmountTenderedErrorVisible = value
            OnPropertyChanged(NameOf(AmountTenderedErrorVisible))
        End Set
    End Property

    Public Property ForeignExchangeCompleteVisible As Boolean
        Get
            Return _ForeignExchangeCompleteVisible
        End Get
        Set(ByVal value As Boolean)
            If _ForeignExchangeCompleteVisible = value Then
                Return
            End If
            _ForeignExchangeCompleteVisible = value
            OnPropertyChanged(NameOf(ForeignExchangeCompleteVisible))
        End Set
    End Property

    ''' <summary>
    ''' ShowGIFTePayResponse does not use this flag. A finished gift card result is shown through
    ''' ResponseVisible instead.
    ''' </summary>
    Public Property GiftCardCompleteVisible As Boolean
        Get
            Return _GiftCardCompleteVisible
        End Get
        Set(ByVal value As Boolean)
            If _GiftCardCompleteVisible = value Then
                Return
            End If
            _GiftCardCompleteVisible = value
            OnPropertyChanged(NameOf(GiftCardCompleteVisible))
        End Set
    End Property

    Public Property ManualCreditAmountErrorVisible As Boolean
        Get
            Return _ManualCreditAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _ManualCreditAmountErrorVisible = value Then
                Return
            End If
            _ManualCreditAmountErrorVisible = value
            OnPropertyChanged(NameOf(ManualCreditAmountErrorVisible))
        End Set
    End Property

    Public Property CustomPaymentAmountErrorVisible As Boolean
        Get
            Return _CustomPaymentAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomPaymentAmountErrorVisible = value Then
                Return
            End If
            _CustomPaymentAmountErrorVisible = value
            OnPropertyChanged(NameOf(CustomPaymentAmountErrorVisible))
        End Set
    End Property

    Public Property ManualCreditAuthCodeErrorVisible As Boolean
        Get
            Return _ManualCreditAuthCodeErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _ManualCreditAuthCodeErrorVisible = value Then
                Return
            End If
            _ManualCreditAuthCodeErrorVisible = value
            OnPropertyChanged(NameOf(ManualCreditAuthCodeErrorVisible))
        End Set
    End Property

    Public Property ChequeAmountErrorVisible As Boolean
        Get
            Return _ChequeAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _ChequeAmountErrorVisible = value Then
                Return
            End If
            _ChequeAmountErrorVisible = value
            OnPropertyChanged(NameOf(ChequeAmountErrorVisible))
        End Set
    End Property

    Public Property ForeignCurrencyVisible As Boolean
        Get
            Return _ForeignCurrencyVisible
        End Get
        Set(ByVal value As Boolean)
            If _ForeignCurrencyVisible = value Then
                Return
            End If
            _ForeignCurrencyVisible = value
            OnPropertyChanged(NameOf(ForeignCurrencyVisible))
        End Set
    End Property

    ''' <summary>
    ''' The four manual credit preset flags are independent of one another. Hiding or showing
    ''' several of them raises one notification for each flag that actually changes.
    ''' </summary>
    Public Property CreditManualPreset1Visible As Boolean
        Get
            Return _CreditManualPreset1Visible
        End Get
        Set(ByVal value As Boolean)
            If _CreditManualPreset1Visible = value Then
                Return
            End If
            _CreditManualPreset1Visible = value
            OnPropertyChanged(NameOf(CreditManualPreset1Visible))
        End Set
    End Property

    Public Property CreditManualPreset2Visible As Boolean
        Get
            Return _CreditManualPreset2Visible
        End Get
        Set(ByVal value As Boolean)
            If _CreditManualPreset2Visible = value Then
                Return
            End If
            _CreditManualPreset2Visible = value
            OnPropertyChanged(NameOf(CreditManualPreset2Visible))
        End Set
    End Property

    Public Property CreditManualPreset3Visible As Boolean
        Get
            Return _CreditManualPreset3Visible
        End Get
        Set(ByVal value As Boolean)
            If _CreditManualPreset3Visible = value Then
                Return
            End If
            _CreditManualPreset3Visible = value
            OnPropertyChanged(NameOf(CreditManualPreset3Visible))
        End Set
    End Property

    Public Property CreditManualPreset4Visible As Boolean
        Get
            Return _CreditManualPreset4Visible
        End Get
        Set(ByVal value As Boolean)
            If _CreditManualPreset4Visible = value Then
                Return
            End If
            _CreditManualPreset4Visible = value
            OnPropertyChanged(NameOf(CreditManualPreset4Visible))
        End Set
    End Property

    ''' <summary>
    ''' CustomerAccountShowInfo sets this True before it reads SelectedCustomerAccount. If no
    ''' account is selected, the summary is already visible with the new header when the first row
    ''' read throws. The rows then keep their earlier values.
    ''' </summary>
    Public Property AccountSummaryVisible As Boolean
        Get
            Return _AccountSummaryVisible
        End Get
        Set(ByVal value As Boolean)
            If _AccountSummaryVisible = value Then
                Return
            End If
            _AccountSummaryVisible = value
            OnPropertyChanged(NameOf(AccountSummaryVisible))
        End Set
    End Property

    ''' <summary>
    ''' The six general preset flags work like the manual credit ones: each notifies on its own and
    ''' only when its value changes.
    ''' </summary>
    Public Property Preset1Visible As Boolean
        Get
            Return _Preset1Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset1Visible = value Then
                Return
            End If
            _Preset1Visible = value
            OnPropertyChanged(NameOf(Preset1Visible))
        End Set
    End Property

    Public Property Preset2Visible As Boolean
        Get
            Return _Preset2Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset2Visible = value Then
                Return
            End If
            _Preset2Visible = value
            OnPropertyChanged(NameOf(Preset2Visible))
        End Set
    End Property

    Public Property Preset3Visible As Boolean
        Get
            Return _Preset3Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset3Visible = value Then
                Return
            End If
            _Preset3Visible = value
            OnPropertyChanged(NameOf(Preset3Visible))
        End Set
    End Property

    Public Property Preset4Visible As Boolean
        Get
            Return _Preset4Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset4Visible = value Then
                Return
            End If
            _Preset4Visible = value
            OnPropertyChanged(NameOf(Preset4Visible))
        End Set
    End Property

    Public Property Preset5Visible As Boolean
        Get
            Return _Preset5Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset5Visible = value Then
                Return
            End If
            _Preset5Visible = value
            OnPropertyChanged(NameOf(Preset5Visible))
        End Set
    End Property

    Public Property Preset6Visible As Boolean
        Get
            Return _Preset6Visible
        End Get
        Set(ByVal value As Boolean)
            If _Preset6Visible = value Then
                Return
            End If
            _Preset6Visible = value
            OnPropertyChanged(NameOf(Preset6Visible))
        End Set
    End Property

    Public Property OrderSummaryVisible As Boolean
        Get
            Return _OrderSummaryVisible
        End Get
        Set(ByVal value As Boolean)
            If _OrderSummaryVisible = value Then
                Return
            End If
            _OrderSummaryVisible = value
            OnPropertyChanged(NameOf(OrderSummaryVisible))
        End Set
    End Property

    Public Property AmountTenderedVisible As Boolean
        Get
            Return _AmountTenderedVisible
        End Get
        Set(ByVal value As Boolean)
            If _AmountTenderedVisible = value Then
                Return
            End If
            _AmountTenderedVisible = value
            OnPropertyChanged(NameOf(AmountTenderedVisible))
        End Set
    End Property

    Public Property CreditManualVisible As Boolean
        Get
            Return _CreditManualVisible
        End Get
        Set(ByVal value As Boolean)
            If _CreditManualVisible = value Then
                Return
            End If
            _CreditManualVisible = value
            OnPropertyChanged(NameOf(CreditManualVisible))
        End Set
    End Property

    Public Property EnterIDVisible As Boolean
        Get
            Return _EnterIDVisible
        End Get
        Set(ByVal value As Boolean)
            If _EnterIDVisible = value Then
                Return
            End If
            _EnterIDVisible = value
            OnPropertyChanged(NameOf(EnterIDVisible))
        End Set
    End Property

    Public Property CustomPaymentMethodVisible As Boolean
        Get
            Return _CustomPaymentMethodVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomPaymentMethodVisible = value Then
                Return
            End If
            _CustomPaymentMethodVisible = value
            OnPropertyChanged(NameOf(CustomPaymentMethodVisible))
        End Set
    End Property

    Public Property ChequeVisible As Boolean
        Get
            Return _ChequeVisible
        End Get
        Set(ByVal value As Boolean)
            If _ChequeVisible = value Then
                Return
            End If
            _ChequeVisible = value
            OnPropertyChanged(NameOf(ChequeVisible))
        End Set
    End Property

    Public Property FinishUpVisible As Boolean
        Get
            Return _FinishUpVisible
        End Get
        Set(ByVal value As Boolean)
            If _FinishUpVisible = value Then
                Return
            End If
            _FinishUpVisible = value
            OnPropertyChanged(NameOf(FinishUpVisible))
        End Set
    End Property

    Public Property CustomPaymentCurrencyFieldErrorVisible As Boolean
        Get
            Return _CustomPaymentCurrencyFieldErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomPaymentCurrencyFieldErrorVisible = value Then
                Return
            End If
            _CustomPaymentCurrencyFieldErrorVisible = value
            OnPropertyChanged(NameOf(CustomPaymentCurrencyFieldErrorVisible))
        End Set
    End Property

    Public Property CustomPaymentTextFieldErrorVisible As Boolean
        Get
            Return _CustomPaymentTextFieldErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomPaymentTextFieldErrorVisible = value Then
                Return
            End If
            _CustomPaymentTextFieldErrorVisible = value
            OnPropertyChanged(NameOf(CustomPaymentTextFieldErrorVisible))
        End Set
    End Property

    Public Property CustomPaymentTotalAmountFieldErrorVisible As Boolean
        Get
            Return _CustomPaymentTotalAmountFieldErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CustomPaymentTotalAmountFieldErrorVisible = value Then
                Return
            End If
            _CustomPaymentTotalAmountFieldErrorVisible = value
            OnPropertyChanged(NameOf(CustomPaymentTotalAmountFieldErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' Fills the shared result panel from a gift card response. Every label and value is written
    ''' before the status branch, so a declined or aborted result still leaves these fields set. Any
    ''' exception, such as a null CmdStatus or TextResponse, is logged and stops the method part
    ''' way. In that case PleaseWaitVisible keeps its previous value and the panel may show a mix of
    ''' old and new fields.
    ''' </summary>
    Private Sub ShowGIFTePayResponse(ByVal response As GIFTePayResponse)

        ' Any exception in this block, including from a property read on the response, skips every
        ' remaining assignment and goes only to the error log.
        Try
            With response
                ' The cash drawer id is set on the response before any field is read. This method
                ' does not read it afterwards.
                .CashDrawerId = 1
                ' Right takes at most the last four characters. "6050110000001234" becomes
                ' "XXXX1234", and a value shorter than four characters is kept whole after the
                ' prefix.
                CardNumberText = "XXXX" & Right(.AcctNo, 4).ToString
                ' This header is overwritten later on a partial approval, so it must stay ahead of
                ' the status branch.
                TransactionResultHeaderText = UCase(.CmdStatus)
                ' The footer is cleared on every response, so text left from an earlier result
                ' never shows with this one.
                ResponseFooterText = String.Empty
                ' The seven labels are fixed. Only the values below vary per response, which lets
                ' the same panel layout serve approved and declined results alike.
                ResponseFieldText1 = "STATUS"
                ResponseFieldText2 = "CARD NUMBER"
                ResponseFieldText3 = "TRAN CODE"
                ResponseFieldText4 = "ORDER NUMBER"
                ResponseFieldText5 = "REFERENCE"
                ResponseFieldText6 = "AMOUNT"
                ResponseFieldText7 = "BALANCE"

                ' Unlike the header, the status value comes from TextResponse, not CmdStatus, so
                ' the panel can show a descriptive message under a short status.
                ResponseFieldValue1 = UCase(.TextResponse)
                ' The full account number appears here even though CardNumberText above keeps only
                ' the last four characters.
                ResponseFieldValue2 = .AcctNo
                ' The tran code is upper-cased and joined to the auth code with one space. For
                ' example, "sale" with auth "A12" gives "SALE A12". An empty auth code leaves a
                ' trailing space.
                ResponseFieldValue3 = UCase(.TranCode) & " " & .AuthCode
                ' The invoice and reference numbers are shown exactly as received, with no case
                ' change or formatting.
                ResponseFieldValue4 = .InvoiceNo
                ResponseFieldValue5 = .RefNo
                ' The shown amount falls back in order: AmountAuthorize, then AmountPurchase, then
                ' blank. For example, a blank AmountAuthorize with AmountPurchase "25" shows
                ' $25.00.
                If IsNumeric(.AmountAuthorize) Then
                    ' The string is converted to a number implicitly before formatting. The
                    ' IsNumeric test just above ensures the conversion can succeed.
                    ResponseFieldValue6 = FormatCurrency(.AmountAuthorize)
                ElseIf IsNumeric(.AmountPurchase) Then
                    ResponseFieldValue6 = FormatCurrency(.AmountPurchase)
                Else
                    ResponseFieldValue6 = String.Empty
                End If
                ' A non-numeric or missing balance shows as blank rather than a zero amount.
                If IsNumeric(.AmountBalance) Then
                    ' The same implicit conversion is used for the balance, again guarded by
                    ' IsNumeric.
                    ResponseFieldValue7 = FormatCurrency(.AmountBalance)
                Else
                    ResponseFieldValue7 = String.Empty
                End If

                ' The status is upper-cased before the test, so any letter case of "approved"
                ' takes the approved path. Every other status, including an empty one, takes the
                ' error branch. A null CmdStatus throws here, and the Catch below handles it.
                If .CmdStatus.ToUpper = "APPROVED" Then
                    ' On approval the retry control is hidden and the check mark icon replaces any
                    ' error icon from a previous attempt.
                    GIFTePayTryAgainVisible = False
                    ResponseButtonsVisible = True
                    ResponseIconData = ResponseIconCheckMark
                    ' Partial approval means the authorized amount is numeric and below the
                    ' order's balance due. The header set from CmdStatus is then replaced with the
                    ' amount still owed. For example, balance 50.00 and authorized 30.00 gives
                    ' "PARTIAL APPROVAL $20.00 DUE", formatted by FormatCurrency in the current
                    ' culture. An authorized amount equal to or above the balance, or a
                    ' non-numeric one, is shown as a full approval. AmountPurchase is not used in
                    ' this test.
                    If IsNumeric(.AmountAuthorize) AndAlso CDbl(.AmountAuthorize) < CurrentOrder.BalanceDue Then
                        ResultsBackgroundColor = "Yellow"
                        ResultsForegroundColor = "Black"
                        TransactionResultHeaderText = "PARTIAL APPROVAL " & FormatCurrency(CurrentOrder.BalanceDue - CDbl(.AmountAuthorize)) & " DUE"
                    Else
                        ' A full approval always uses white text on dark green. Only a partial
                        ' approval switches to black on yellow.
                        ResultsBackgroundColor = "DarkGreen"
                        ResultsForegroundColor = "White"
                    End If

                    ' Runs only on the approved path, including partial approvals. Declined and
                    ' error results never reach it.
                    Call PrintStatus()
                Else
                    ' The try-again control and the response buttons are always set opposite to
                    ' each other. A declined card offers a retry in place of the normal buttons.
                    GIFTePayTryAgainVisible = True
                    ' This branch also covers statuses other than a decline, such as an error or
                    ' an empty status, since only "APPROVED" takes the branch above.
                    ResponseButtonsVisible = False
                    ResponseIconData = ResponseIconError
                    ResultsBackgroundColor = "Red"
                    ResultsForegroundColor = "White"
                End If
                ' Cleared only after the branch above succeeds. This keeps the wait panel up until
                ' the result, colours and icon are all chosen.
                PleaseWaitVisible = False
                ' An aborted response hides the whole result panel, even though the fields,
                ' colours and icon were already set above. PleaseWaitVisible was cleared just
                ' before, so an abort leaves neither panel visible. The check is case-sensitive
                ' and runs on the raw TextResponse, not the upper-cased copy.
                If .TextResponse.Contains("ABORTED") Then
                    ' Assigning Nothing changes only this ByVal parameter. The caller's reference
                    ' is untouched, and the With block already holds its own reference, so nothing
                    ' after this line is affected.
                    response = Nothing
                    ResponseVisible = False
                Else
                    ' Any response that is not aborted shows the panel, whether it was approved or
                    ' declined, with the colours and icon chosen above.
                    ResponseVisible = True
                End If
            End With
        Catch ex As Exception
            ' The exception is logged with no method name, unlike the customer account methods,
            ' which pass their own name to WriteErrorLog.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a cloud gift card sale for the current order from the entered card data and the
    ''' tendered amount. The wait panel is shown first, before any parsing. If an exception is
    ''' thrown while building the request, it is logged and PleaseWaitVisible stays True.
    ''' </summary>
    Private Sub GiftCardTransactionProcessCloud()

        ' Inside this block the request takes merchant and store ids from the cloud settings and
        ' the station id from GetPosStationId. The cashier name is the FullNameFirstLast of the
        ' first user whose id matches the order's cashier, and no match gives the fixed text
        ' "server name error" in place of Nothing.
        Try
            ' The wait panel is raised first, so it shows even when building the request fails
            ' straight away.
            PleaseWaitVisible = True
            ' The amount is parsed with NumberStyles.Currency in the current culture, so symbols
            ' and group separators are allowed. For example, "$1,234.50" gives 1234.5 under en-US.
            ' Null, empty or non-numeric text throws here, and the Catch below handles it. A null
            ' IDEnteredText also throws at its ToString call.
            Dim myGiftCardCloudTransaction As New CloudClient.GiftCardTransaction() With {
                .MerchantId = Dataservice.CloudServiceSettings.MerchantId,
                .StoreId = Dataservice.CloudServiceSettings.StoreId,
                .PosStationId = GetPosStationId(),
                .TrackData = IDEnteredText.ToString(),
                .Amount = Double.Parse(_AmountTenderedText, Globalization.NumberStyles.Currency),
                .CashierName = Dataservice.Users.Where(Function(x) x.UserId = CurrentOrder.CashierUserId).Select(Function(x) x.FullNameFirstLast).DefaultIfEmpty("server name error").FirstOrDefault()
            }
            ' Type and order id are set after the initializer. They come from the current state of
            ' CurrentOrder, so a null CurrentOrder throws here and is logged.
            myGiftCardCloudTransaction.TransactionType = PosExtensions.GiftCardTransactionType.Sale
            myGiftCardCloudTransaction.OrderId = CurrentOrder.OrderId
        Catch ex As Exception
            ' A failure here only logs. No error flag such as CloudServiceErrorVisible is raised,
            ' and the wait panel stays up.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

End Class
End Namespace
