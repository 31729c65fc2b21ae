' Holds the settle screen's bindable payment state, grouped roughly into results colours, customer
' account, pole display, foreign currency, change due, gift card, cheque and manual credit values.
' Every setter follows one pattern: compare the incoming value with the stored one, return early
' when they match, otherwise store it and then call OnPropertyChanged from BaseViewModel. Texts
' and colours are strings compared ordinally, flags, IDs and cheque mode use =, amounts that are
' Doubles are compared exactly, and the account and account mode go through Object.Equals. No
' setter validates, converts or updates another property. Keeping related values consistent, such
' as a total and its parts or local and foreign amounts, is therefore up to whoever assigns them.
Option Strict On
Option Explicit On
Option Infer Off

Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base


Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Holds one response value as raw text, and the getter hands back exactly what was last
    ''' assigned, Nothing included; no trimming or formatting happens on the way in or out.
    ''' </summary>
    Public Property ResponseFieldValue5() As String
        Get
            Return _ResponseFieldValue5
        End Get
        Set(ByVal value As String)
            ' Ordinal comparison treats Nothing and an empty string as different, so changing
            ' Nothing to "" or back still raises a notification. Case differences also count as
            ' changes.
            If String.Equals(_ResponseFieldValue5, value, StringComparison.Ordinal) Then Return
            ' The field is written before the notification so that handlers reading the property
            ' during the event see the new value.
            _ResponseFieldValue5 = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Colours are kept as strings, not colour objects, so one colour spelled two ways, for example
    ''' "#FFFFFF" then "#ffffff", fails the ordinal test and raises a notification even though the
    ''' shade is the same.
    ''' </summary>
    Public Property ResultsBackgroundColor As String
        Get
            Return _ResultsBackgroundColor
        End Get
        Set(ByVal value As String)
            If String.Equals(_ResultsBackgroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsBackgroundColor = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Set independently of ResultsBackgroundColor. Changing the whole results scheme takes two
    ''' assignments and two notifications, and a listener reacting to the first one still reads the
    ''' old foreground.
    ''' </summary>
    Public Property ResultsForegroundColor As String
        Get
            Return _ResultsForegroundColor
        End Get
        Set(ByVal value As String)
            If String.Equals(_ResultsForegroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsForegroundColor = value
            OnPropertyChanged()
        End Set
    End Property

#Region "Customer Account Transactions"
    ''' <summary>
    ''' Nothing here recomputes this text when CustomerAccountTransactionAmountText or
    ''' CustomerAccountTransactionGratuityText changes. After either of those is assigned, this
    ''' value stays as it was until the caller assigns it too.
    ''' </summary>
    Public Property CustomerAccountTransactionTotalWithGratuityText As String
        Get
            Return _CustomerAccountTransactionTotalWithGratuityText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionTotalWithGratuityText, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionTotalWithGratuityText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The amount field has its own background string, separate from the gratuity one. Highlighting
    ''' one field and clearing the other therefore needs two assignments, each with its own
    ''' notification.
    ''' </summary>
    Public Property CustomerAccountTransactionAmountBackground As String
        Get
            Return _CustomerAccountTransactionAmountBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionAmountBackground, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionAmountBackground = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property CustomerAccountTransactionGratuityBackground As String
        Get
            Return _CustomerAccountTransactionGratuityBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionGratuityBackground, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionGratuityBackground = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Switching the mode leaves the header, amount, gratuity and total texts untouched. Values
    ''' entered under one mode are still present after switching unless the caller reassigns them.
    ''' </summary>
    Public Property CustomerAccountTransactionMode As eSettleScreenCustomerAccountTransactionMode
        Get
            Return _CustomerAccountTransactionMode
        End Get
        Set(ByVal value As eSettleScreenCustomerAccountTransactionMode)
            ' Object.Equals boxes both enum values and compares them by value, giving the same
            ' result as the = test used for ChequeMode.
            If Object.Equals(_CustomerAccountTransactionMode, value) Then Return
            _CustomerAccountTransactionMode = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The amount is stored as entered text and never parsed here. A string that is not a number at
    ''' all is accepted and notified like any other value.
    ''' </summary>
    Public Property CustomerAccountTransactionAmountText As String
        Get
            Return _CustomerAccountTransactionAmountText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionAmountText, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionAmountText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Like the amount, the gratuity is plain text. An empty string and Nothing both count as
    ''' values in their own right, and moving between them notifies.
    ''' </summary>
    Public Property CustomerAccountTransactionGratuityText As String
        Get
            Return _CustomerAccountTransactionGratuityText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionGratuityText, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionGratuityText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The header text is independent of CustomerAccountTransactionMode. A mode change does not
    ''' rewrite it, so a header that should match the mode must be assigned alongside it.
    ''' </summary>
    Public Property CustomerAccountTransactionHeaderText As String
        Get
            Return _CustomerAccountTransactionHeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomerAccountTransactionHeaderText, value, StringComparison.Ordinal) Then Return
            _CustomerAccountTransactionHeaderText = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

    Public Property SelectedCustomerAccount As CustomerAccount
        Get
            Return _SelectedCustomerAccount
        End Get
        Set(ByVal value As CustomerAccount)
            ' Object.Equals returns True for the same instance. Changing fields on the selected
            ' account and assigning it again therefore raises no notification. Assign a different
            ' instance, or Nothing first, to force a refresh.
            If Object.Equals(_SelectedCustomerAccount, value) Then Return
            ' Nothing is accepted and clears the selection. From then on the getter returns
            ' Nothing, so code that reads members of the selected account has to check for it
            ' first.
            _SelectedCustomerAccount = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The top and bottom pole display lines are separate properties. Because each setter stores
    ''' before notifying, a listener woken by the top line's change sees the new top text next to
    ''' the bottom line's old text until the bottom is assigned too.
    ''' </summary>
    Public Property PoleDisplayMessageTop As String
        Get
            Return _PoleDisplayMessageTop
        End Get
        Set(ByVal value As String)
            If String.Equals(_PoleDisplayMessageTop, value, StringComparison.Ordinal) Then Return
            _PoleDisplayMessageTop = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The bottom line has no length limit or padding here. Whatever text is assigned is stored and
    ''' passed on unchanged.
    ''' </summary>
    Public Property PoleDisplayMessageBottom As String
        Get
            Return _PoleDisplayMessageBottom
        End Get
        Set(ByVal value As String)
            If String.Equals(_PoleDisplayMessageBottom, value, StringComparison.Ordinal) Then Return
            _PoleDisplayMessageBottom = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' This flag is stored on its own and does not clear or refill PoleDisplayMessageTop or
    ''' PoleDisplayMessageBottom. Those keep their text whether the flag is True or False.
    ''' </summary>
    Public Property PoleDisplayDefaultText As Boolean
        Get
            Return _PoleDisplayDefaultText
        End Get
        Set(ByVal value As Boolean)
            If _PoleDisplayDefaultText = value Then Return
            _PoleDisplayDefaultText = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property PaymentMethodsEnabled As Boolean
        Get
            Return _PaymentMethodsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The field starts False, so assigning False before any other value returns early and
            ' raises nothing. A binding gets its starting state only from its own first read.
            If _PaymentMethodsEnabled = value Then Return
            ' Stored before the notification, so a handler that reads PaymentMethodsEnabled during
            ' the change sees the value just assigned.
            _PaymentMethodsEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property GiftCardMaximumAmountTendered() As Double
        Get
            Return _GiftCardMaximumAmountTendered
        End Get
        Set(ByVal value As Double)
            ' Doubles are compared exactly. A total that differs only in the last bit counts as a
            ' change, for example 0.1 + 0.2 (0.30000000000000004) against 0.3. NaN never equals
            ' itself, so it notifies on every assignment.
            If _GiftCardMaximumAmountTendered = value Then Return
            _GiftCardMaximumAmountTendered = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Uses the same exact = test as the gift card limit. Under that test 0.0 and -0.0 are equal,
    ''' so switching between them raises nothing, while any other bit difference counts as a change.
    ''' </summary>
    Public Property LoyaltyCardMaximumAmountTendered() As Double
        Get
            Return _LoyaltyCardMaximumAmountTendered
        End Get
        Set(ByVal value As Double)
            ' No range check: a negative or zero limit is stored as given. Any rule that a limit
            ' must be positive belongs to the code that assigns it.
            If _LoyaltyCardMaximumAmountTendered = value Then Return
            _LoyaltyCardMaximumAmountTendered = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property AmountTenderedPresetsEnabled As Boolean
        Get
            Return _AmountTenderedPresetsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Stored separately from the CreditManualPreset texts and Selected flags. Turning
            ' presets off does not clear a preset that is already selected.
            If _AmountTenderedPresetsEnabled = value Then Return
            _AmountTenderedPresetsEnabled = value
            OnPropertyChanged()
        End Set
    End Property

#Region "Foreign Currency"
    ''' <summary>
    ''' Choosing a currency means assigning the ID, name, symbol and rate one at a time, each with
    ''' its own notification. Between those assignments a listener can read a mix of the old and new
    ''' currency's values.
    ''' </summary>
    Public Property SelectedForeignCurrencySymbol As String
        Get
            Return _SelectedForeignCurrencySymbol
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencySymbol, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencySymbol = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The foreign and local tendered amounts are both text and neither is derived from the other
    ''' or from SelectedForeignCurrencyExchangeRate. The caller computes and assigns each one.
    ''' </summary>
    Public Property SelectedForeignCurrencyAmountTenderedForeign As String
        Get
            Return _SelectedForeignCurrencyAmountTenderedForeign
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencyAmountTenderedForeign, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencyAmountTenderedForeign = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Setting this local amount does not touch SelectedForeignCurrencyAmountTenderedForeign. After
    ''' a rate change both texts keep their old values until reassigned.
    ''' </summary>
    Public Property SelectedForeignCurrencyAmountTenderedLocal As String
        Get
            Return _SelectedForeignCurrencyAmountTenderedLocal
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencyAmountTenderedLocal, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencyAmountTenderedLocal = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property SelectedForeignCurrencyId As Integer
        Get
            Return _SelectedForeignCurrencyId
        End Get
        Set(ByVal value As Integer)
            ' The ID starts at 0, so assigning 0 before any selection is treated as no change and
            ' raises nothing.
            If _SelectedForeignCurrencyId = value Then Return
            _SelectedForeignCurrencyId = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The name is not looked up from SelectedForeignCurrencyId. An ID and a name from different
    ''' currencies can sit side by side if they are assigned that way.
    ''' </summary>
    Public Property SelectedForeignCurrencyName As String
        Get
            Return _SelectedForeignCurrencyName
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencyName, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencyName = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' No validation is applied, so a rate of 0 or a negative rate is stored as given. Any code
    ''' that divides by this rate has to guard against 0 itself.
    ''' </summary>
    Public Property SelectedForeignCurrencyExchangeRate() As Double
        Get
            Return _SelectedForeignCurrencyExchangeRate
        End Get
        Set(ByVal value As Double)
            If _SelectedForeignCurrencyExchangeRate = value Then Return
            _SelectedForeignCurrencyExchangeRate = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Change due in local terms is display text set by the caller. Nothing here recalculates it
    ''' when the tendered amounts or the rate change.
    ''' </summary>
    Public Property SelectedForeignCurrencyChangeDueLocal As String
        Get
            Return _SelectedForeignCurrencyChangeDueLocal
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencyChangeDueLocal, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencyChangeDueLocal = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Kept independent of SelectedForeignCurrencyChangeDueLocal. The two change texts agree only
    ''' if the caller assigns matching values.
    ''' </summary>
    Public Property SelectedForeignCurrencyChangeDueForeign As String
        Get
            Return _SelectedForeignCurrencyChangeDueForeign
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedForeignCurrencyChangeDueForeign, value, StringComparison.Ordinal) Then Return
            _SelectedForeignCurrencyChangeDueForeign = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Not tied to PaymentMethodsEnabled or AdditionalPaymentEnabled. Each enabled flag changes
    ''' only when assigned directly, so disabling payment methods leaves this button's state as it
    ''' was.
    ''' </summary>
    Public Property TransactionButtonEnabled As Boolean
        Get
            Return _TransactionButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _TransactionButtonEnabled = value Then Return
            _TransactionButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

#Region "Change Due"
    ''' <summary>
    ''' A colour string for the change due area, compared ordinally like the other backgrounds, so
    ''' case or format differences in the same colour still notify.
    ''' </summary>
    Public Property ChangeDueBackground() As String
        Get
            Return _ChangeDueBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChangeDueBackground, value, StringComparison.Ordinal) Then Return
            _ChangeDueBackground = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The ForeignExchange texts are stored apart from the SelectedForeignCurrency values.
    ''' Assigning SelectedForeignCurrencyName, for example, leaves this text unchanged until it is
    ''' set too.
    ''' </summary>
    Public Property ForeignExchangeCurrencyText As String
        Get
            Return _ForeignExchangeCurrencyText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ForeignExchangeCurrencyText, value, StringComparison.Ordinal) Then Return
            _ForeignExchangeCurrencyText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Held as text rather than as the Double in SelectedForeignCurrencyExchangeRate, so its
    ''' formatting is whatever the caller chose and it can drift from the numeric rate if only one
    ''' is updated.
    ''' </summary>
    Public Property ForeignExchangeRateText As String
        Get
            Return _ForeignExchangeRateText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ForeignExchangeRateText, value, StringComparison.Ordinal) Then Return
            _ForeignExchangeRateText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Separate from SelectedForeignCurrencyChangeDueForeign. Setting one does not copy into the
    ''' other.
    ''' </summary>
    Public Property ForeignExchangeChangeDueForeignText As String
        Get
            Return _ForeignExchangeChangeDueForeignText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ForeignExchangeChangeDueForeignText, value, StringComparison.Ordinal) Then Return
            _ForeignExchangeChangeDueForeignText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Separate from SelectedForeignCurrencyChangeDueLocal. Setting one does not copy into the
    ''' other.
    ''' </summary>
    Public Property ForeignExchangeChangeDueLocalText As String
        Get
            Return _ForeignExchangeChangeDueLocalText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ForeignExchangeChangeDueLocalText, value, StringComparison.Ordinal) Then Return
            _ForeignExchangeChangeDueLocalText = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

#Region "Gift Card Values"
    ''' <summary>
    ''' The previous, deducted and remaining gift card texts are stored independently, and nothing
    ''' checks that they add up. A matched set such as "50.00", "20.00" and "30.00" has to be
    ''' assigned as three separate values.
    ''' </summary>
    Public Property GiftCardPreviousText As String
        Get
            Return _GiftCardPreviousText
        End Get
        Set(ByVal value As String)
            If String.Equals(_GiftCardPreviousText, value, StringComparison.Ordinal) Then Return
            _GiftCardPreviousText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The deducted text is not compared with GiftCardMaximumAmountTendered. A deduction above that
    ''' limit is stored without complaint.
    ''' </summary>
    Public Property GiftCardDeductedText As String
        Get
            Return _GiftCardDeductedText
        End Get
        Set(ByVal value As String)
            If String.Equals(_GiftCardDeductedText, value, StringComparison.Ordinal) Then Return
            _GiftCardDeductedText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Remaining is never derived from the other two gift card texts. If only previous or deducted
    ''' is reassigned, this keeps its old value.
    ''' </summary>
    Public Property GiftCardRemainingText As String
        Get
            Return _GiftCardRemainingText
        End Get
        Set(ByVal value As String)
            If String.Equals(_GiftCardRemainingText, value, StringComparison.Ordinal) Then Return
            _GiftCardRemainingText = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

    Public Property AdditionalPaymentEnabled() As Boolean
        Get
            Return _AdditionalPaymentEnabled
        End Get
        Set(ByVal value As Boolean)
            If _AdditionalPaymentEnabled = value Then Return
            ' Stored before notifying, like the other flags, so handlers see the new value when
            ' they read it during the event.
            _AdditionalPaymentEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property AmountTenderedText As String
        Get
            Return _AmountTenderedText
        End Get
        Set(ByVal value As String)
            ' Amounts are held as display text, so "5" and "5.00" count as different values.
            ' Reformatting alone raises a notification.
            If String.Equals(_AmountTenderedText, value, StringComparison.Ordinal) Then Return
            _AmountTenderedText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' This is a separate copy from AmountTenderedText. Updating the tendered text does not carry
    ''' over here, so the two can show different values.
    ''' </summary>
    Public Property AmountTenderedCompleteText As String
        Get
            Return _AmountTenderedCompleteText
        End Get
        Set(ByVal value As String)
            If String.Equals(_AmountTenderedCompleteText, value, StringComparison.Ordinal) Then Return
            _AmountTenderedCompleteText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Compared ordinally as text. Re-assigning an identical string raises nothing, while a
    ''' reformatted amount such as "0" then "0.00" raises a notification.
    ''' </summary>
    Public Property ChangeDueCompleteText As String
        Get
            Return _ChangeDueCompleteText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChangeDueCompleteText, value, StringComparison.Ordinal) Then Return
            _ChangeDueCompleteText = value
            OnPropertyChanged()
        End Set
    End Property

#Region "Cheque Mode"
    Public Property ChequeMode As eSettleScreenChequeMode
        Get
            Return _ChequeMode
        End Get
        Set(ByVal value As eSettleScreenChequeMode)
            ' The field already holds the enum's zero value, so assigning that value first raises
            ' nothing.
            If _ChequeMode = value Then Return
            _ChequeMode = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The header is independent of ChequeMode. Switching mode does not rewrite it.
    ''' </summary>
    Public Property ChequeHeaderText As String
        Get
            Return _ChequeHeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeHeaderText, value, StringComparison.Ordinal) Then Return
            _ChequeHeaderText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Each cheque field has its own background string. Moving the highlight from the number to the
    ''' gratuity field takes two assignments, one clearing and one setting, with a notification for
    ''' each.
    ''' </summary>
    Public Property ChequeNumberBackground As String
        Get
            Return _ChequeNumberBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeNumberBackground, value, StringComparison.Ordinal) Then Return
            _ChequeNumberBackground = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The cheque number is kept as text, so leading zeros survive; "00123" and "123" are different
    ''' values and moving between them notifies.
    ''' </summary>
    Public Property ChequeNumberText As String
        Get
            Return _ChequeNumberText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeNumberText, value, StringComparison.Ordinal) Then Return
            _ChequeNumberText = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property ChequeGratuityBackground As String
        Get
            Return _ChequeGratuityBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeGratuityBackground, value, StringComparison.Ordinal) Then Return
            _ChequeGratuityBackground = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Not combined with any amount here. ChequeTotalText is not recalculated when this changes.
    ''' </summary>
    Public Property ChequeGratuityText As String
        Get
            Return _ChequeGratuityText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeGratuityText, value, StringComparison.Ordinal) Then Return
            _ChequeGratuityText = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property ChequeTotalBackground As String
        Get
            Return _ChequeTotalBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeTotalBackground, value, StringComparison.Ordinal) Then Return
            _ChequeTotalBackground = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The total is assigned directly and never computed from ChequeGratuityText or any other
    ''' amount.
    ''' </summary>
    Public Property ChequeTotalText As String
        Get
            Return _ChequeTotalText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ChequeTotalText, value, StringComparison.Ordinal) Then Return
            _ChequeTotalText = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

#Region "Manual Credit"
    Public Property ManualCreditRequireAuthCode As Boolean
        Get
            Return _ManualCreditRequireAuthCode
        End Get
        Set(ByVal value As Boolean)
            ' Turning this flag off leaves CreditManualAuthCodeText as it was; clearing it is up
            ' to the caller.
            If _ManualCreditRequireAuthCode = value Then Return
            _ManualCreditRequireAuthCode = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from CreditManualHeaderText and ChequeHeaderText. Each payment kind's header
    ''' changes only through its own property.
    ''' </summary>
    Public Property CustomPaymentHeaderText As String
        Get
            Return _CustomPaymentHeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CustomPaymentHeaderText, value, StringComparison.Ordinal) Then Return
            _CustomPaymentHeaderText = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualHeaderText As String
        Get
            Return _CreditManualHeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualHeaderText, value, StringComparison.Ordinal) Then Return
            _CreditManualHeaderText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Accepted whatever ManualCreditRequireAuthCode holds. An empty string or Nothing is stored
    ''' even when the flag is True, so any check that a required code is present has to happen
    ''' outside this setter.
    ''' </summary>
    Public Property CreditManualAuthCodeText As String
        Get
            Return _CreditManualAuthCodeText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualAuthCodeText, value, StringComparison.Ordinal) Then Return
            _CreditManualAuthCodeText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Like the other total texts, this is assigned directly and not derived from a gratuity or
    ''' preset value.
    ''' </summary>
    Public Property CreditManualTotalText As String
        Get
            Return _CreditManualTotalText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualTotalText, value, StringComparison.Ordinal) Then Return
            _CreditManualTotalText = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' A colour string for the auth code field, independent of ManualCreditRequireAuthCode. Making
    ''' the code required does not change this background.
    ''' </summary>
    Public Property CreditManualAuthCodeBackground As String
        Get
            Return _CreditManualAuthCodeBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualAuthCodeBackground, value, StringComparison.Ordinal) Then Return
            _CreditManualAuthCodeBackground = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualGratuityBackground As String
        Get
            Return _CreditManualGratuityBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualGratuityBackground, value, StringComparison.Ordinal) Then Return
            _CreditManualGratuityBackground = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualTotalBackground As String
        Get
            Return _CreditManualTotalBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualTotalBackground, value, StringComparison.Ordinal) Then Return
            _CreditManualTotalBackground = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The four preset texts are plain strings set one by one. In this code only presets 1 and 2
    ''' have a Selected flag, so presets 3 and 4 carry text alone.
    ''' </summary>
    Public Property CreditManualPreset1Text As String
        Get
            Return _CreditManualPreset1Text
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualPreset1Text, value, StringComparison.Ordinal) Then Return
            _CreditManualPreset1Text = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Changing a preset's text does not change its Selected flag, so a preset that stays selected
    ''' can end up showing new text.
    ''' </summary>
    Public Property CreditManualPreset2Text As String
        Get
            Return _CreditManualPreset2Text
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualPreset2Text, value, StringComparison.Ordinal) Then Return
            _CreditManualPreset2Text = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualPreset3Text As String
        Get
            Return _CreditManualPreset3Text
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualPreset3Text, value, StringComparison.Ordinal) Then Return
            _CreditManualPreset3Text = value
            OnPropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Same ordinal text test as the other presets. Assigning the same string again raises nothing.
    ''' </summary>
    Public Property CreditManualPreset4Text As String
        Get
            Return _CreditManualPreset4Text
        End Get
        Set(ByVal value As String)
            If String.Equals(_CreditManualPreset4Text, value, StringComparison.Ordinal) Then Return
            _CreditManualPreset4Text = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualPreset1Selected As Boolean
        Get
            Return _CreditManualPreset1Selected
        End Get
        Set(ByVal value As Boolean)
            ' The preset flags are independent. Selecting one does not clear the other, so keeping
            ' at most one selected is up to the caller.
            If _CreditManualPreset1Selected = value Then Return
            _CreditManualPreset1Selected = value
            OnPropertyChanged()
        End Set
    End Property
    Public Property CreditManualPreset2Selected As Boolean
        Get
            Return _CreditManualPreset2Selected
        End Get
        Set(ByVal value As Boolean)
            ' Has the same independence as preset 1. Setting this to True while
            ' CreditManualPreset1Selected is also True leaves both selected.
            If _CreditManualPreset2Selected = value Then Return
            _CreditManualPreset2Selected = value
            OnPropertyChanged()
        End Set
    End Property
#End Region


End Class
End Namespace
