' Holds the bindable state of the customer-information screen as properties over private fields,
' each raising a change notification through OnPropertyChanged only when its value really changes.
' Every setter keeps the same order: compare with the stored value, return early if equal, store,
' then notify, so handlers read the new value and repeated writes raise nothing. Commands, the
' selected customer and detail, visibility and enable flags, texts, colours and integer limits are
' plain storage with no effect on one another. Only the search filter and the main phone text
' reach further, each calling FillCustomerSearchResults, while the account barcode strips the
' scanner terminator before it is stored.
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums


Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel


    Inherits Base.BaseViewModel


#Region "Public Variables"


#Region "ICommand"

    ''' <summary>
    ''' Replacing the command raises a change, so a bound control switches to the new command.
    ''' Setting Nothing over an existing command also raises one and leaves the control with no
    ''' command, while Nothing over Nothing raises nothing because Object.Equals treats two Nothing
    ''' values as equal.
    ''' </summary>
    Public Property PhoneNumberTypeButtonCommand As ICommand

        Get

            Return _PhoneNumberTypeButtonCommand

        End Get

        Set(value As ICommand)

            ' Object.Equals is reference identity unless the command type overrides Equals.
            ' Assigning the same command again is ignored.
            If Object.Equals(_PhoneNumberTypeButtonCommand, value) Then Return

            _PhoneNumberTypeButtonCommand = value

            ' Notifying after the store lets any PropertyChanged handler read the new command;
            ' swapping the store and the notify would hand listeners the old value.
            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The two phone commands are separate fields, so assigning this one never replaces
    ''' PhoneNumberTypeButtonCommand, and each raises only its own change.
    ''' </summary>
    Public Property PhoneNumberButtonCommand As ICommand

        Get

            Return _PhoneNumberButtonCommand

        End Get

        Set(value As ICommand)

            If Object.Equals(_PhoneNumberButtonCommand, value) Then Return

            _PhoneNumberButtonCommand = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Assigning a command here only changes what the binding will call; the setter never runs the
    ''' command.
    ''' </summary>
    Public Property CustomerInfoButtonClickCommand As ICommand

        Get

            Return _CustomerInfoButtonClickCommand

        End Get

        Set(value As ICommand)

            If Object.Equals(_CustomerInfoButtonClickCommand, value) Then Return

            _CustomerInfoButtonClickCommand = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' DeliveryZoneSelectedCommand, CustomerDetailSelectedCommand and CustomerTypeSelectedCommand
    ''' are independent slots; setting one notifies only its own name, so views bound to the others
    ''' are not refreshed.
    ''' </summary>
    Public Property DeliveryZoneSelectedCommand As ICommand

        Get

            Return _DeliveryZoneSelectedCommand

        End Get

        Set(value As ICommand)

            If Object.Equals(_DeliveryZoneSelectedCommand, value) Then Return

            _DeliveryZoneSelectedCommand = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property CustomerDetailSelectedCommand As ICommand

        Get

            Return _CustomerDetailSelectedCommand

        End Get

        Set(value As ICommand)

            If Object.Equals(_CustomerDetailSelectedCommand, value) Then Return

            _CustomerDetailSelectedCommand = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property CustomerTypeSelectedCommand As ICommand

        Get

            Return _CustomerTypeSelectedCommand

        End Get

        Set(value As ICommand)

            If Object.Equals(_CustomerTypeSelectedCommand, value) Then Return

            _CustomerTypeSelectedCommand = value

            OnPropertyChanged()

        End Set

    End Property

#End Region

#Region "Observable"

    ''' <summary>
    ''' The selected customer and SelectedCustomerDetail are set separately. Changing one here never
    ''' changes or clears the other.
    ''' </summary>
    Public Property SelectedCustomer As Customer

        Get

            Return _SelectedCustomer

        End Get

        Set(value As Customer)

            ' Object.Equals defers to Customer's own Equals. If that type compares by value,
            ' assigning a different but equal instance keeps the old object and raises nothing.
            If Object.Equals(_SelectedCustomer, value) Then Return

            ' Object.Equals returns False when exactly one side is Nothing, without calling
            ' Customer's Equals, so clearing a selected customer to Nothing always stores and
            ' notifies.
            _SelectedCustomer = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property SelectedCustomerDetail As CustomerDetail

        Get

            Return _SelectedCustomerDetail

        End Get

        Set(value As CustomerDetail)

            ' Reassigning the same CustomerDetail instance after changing its contents in place
            ' passes this check as equal and raises no change for SelectedCustomerDetail; any
            ' refresh then depends on CustomerDetail raising its own events.
            If Object.Equals(_SelectedCustomerDetail, value) Then Return

            _SelectedCustomerDetail = value

            OnPropertyChanged()

        End Set

    End Property

#End Region

#End Region

    ''' <summary>
    ''' PhoneNumberText does not touch this flag, so once shown, a phone-entry error stays visible
    ''' until some caller sets it back to False.
    ''' </summary>
    Public Property DataEntryPhoneNumberErrorVisible As Boolean

        Get

            Return _DataEntryPhoneNumberErrorVisible

        End Get

        Set(value As Boolean)

            ' Rewriting a flag with its current value raises no event, so setting it again cannot
            ' force the view to re-render.
            If _DataEntryPhoneNumberErrorVisible = value Then Return

            _DataEntryPhoneNumberErrorVisible = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Worked example: typing Smith one letter at a time moves the filter through S, Sm, Smi, Smit
    ''' and Smith and runs five searches, all with False, while pasting the whole word runs one.
    ''' </summary>
    Public Property CustomerSearchFilter As String
        Get
            Return _customerSearchFilter
        End Get
        Set(ByVal value As String)
            ' The comparison is ordinal, so a change only in letter case counts as new text and
            ' searches again. Nothing and an empty string also count as different, so clearing a
            ' never-set filter to an empty string runs one search.
            If String.Equals(_customerSearchFilter, value, StringComparison.Ordinal) Then
                ' Returning here also skips FillCustomerSearchResults, so assigning the current
                ' text again cannot refresh the results.
                Return
            End If
            ' Store the new text before notifying and refreshing, so anything that reads the
            ' property during either step sees the new value.
            _customerSearchFilter = value
            ' The name is passed as a literal here, while most setters in this class pass none. It
            ' must stay equal to the property name, or bindings to CustomerSearchFilter stop
            ' updating.
            OnPropertyChanged("CustomerSearchFilter")
            ' Every real change to the filter reruns the search, so each keystroke bound here
            ' costs one refresh. This caller passes False and PhoneNumberText passes True; keep
            ' the two distinct.
            FillCustomerSearchResults(False)
        End Set
    End Property
    ''' <summary>
    ''' Worked example: entering 123 digit by digit runs three searches with True, one per
    ''' keystroke, and a backspace to 12 runs a fourth.
    ''' </summary>
    Public Property PhoneNumberText As String
        Get
            Return _phoneNumberText
        End Get
        Set(ByVal value As String)
            ' Same ordinal rule as the search filter: only a real text change, including Nothing
            ' to empty, reaches the search below.
            If String.Equals(_phoneNumberText, value, StringComparison.Ordinal) Then
                ' An early return here means neither a notification nor a search.
                Return
            End If
            _phoneNumberText = value
            ' The notification comes before FillCustomerSearchResults is called, so listeners
            ' learn of the new text before the search starts.
            OnPropertyChanged("PhoneNumberText")
            ' Phone text reruns the search too. Setting PhoneNumberText and then
            ' CustomerSearchFilter runs two searches, one for each change.
            FillCustomerSearchResults(True)
        End Set
    End Property
    ''' <summary>
    ''' Holds a scanned account code; unlike the two search texts, storing it starts no search and
    ''' only notifies.
    ''' </summary>
    Public Property CustomerAccountBarcode As String
        Get
            Return _customerAccountBarcode
        End Get
        Set(ByVal value As String)
            ' This check runs on the raw input, before the terminator is stripped below. When the
            ' input contains the terminator it cannot match the stored, already stripped value, so
            ' it is stored and announced again even if the stripped code is unchanged.
            If String.Equals(_customerAccountBarcode, value, StringComparison.Ordinal) Then
                ' Worked example: with 12345 stored, input 12345 returns here, while 12345
                ' followed by the terminator passes, is stripped to 12345 and notifies again with
                ' unchanged text.
                Return
            End If

            ' Strip the scanner terminator before storing, so the field and anything bound to it
            ' hold only the scanned code.
            value = Microsoft.VisualBasic.Strings.Replace(value, wedgeScannerTerminator, "")

            ' Strings.Replace removes every occurrence of the terminator, not just a trailing one,
            ' so a terminator inside the input is dropped too and the pieces on either side are
            ' joined.
            _customerAccountBarcode = value
            ' The notification carries the stripped code, so a handler reading
            ' CustomerAccountBarcode never sees the terminator.
            OnPropertyChanged("CustomerAccountBarcode")
        End Set
    End Property

    ''' <summary>
    ''' The three user-defined field flags are set apart from the UserDefinedField1Label to
    ''' UserDefinedField3Label texts; disabling a field here changes no label.
    ''' </summary>
    Public Property UserDefinedField1Enabled As Boolean

        Get

            Return _UserDefinedField1Enabled

        End Get

        Set(value As Boolean)

            ' As with every Boolean flag in this class, only a real change from True to False or
            ' back raises an event.
            If _UserDefinedField1Enabled = value Then Return

            _UserDefinedField1Enabled = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property UserDefinedField2Enabled As Boolean

        Get

            Return _UserDefinedField2Enabled

        End Get

        Set(value As Boolean)

            If _UserDefinedField2Enabled = value Then Return

            _UserDefinedField2Enabled = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Each of the three flags changes only its own field, so a caller that enables all three sends
    ''' three separate notifications.
    ''' </summary>
    Public Property UserDefinedField3Enabled As Boolean

        Get

            Return _UserDefinedField3Enabled

        End Get

        Set(value As Boolean)

            If _UserDefinedField3Enabled = value Then Return

            _UserDefinedField3Enabled = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' This only says whether the subject can be edited. The subject text stays in
    ''' EmailSmsMessageSubject either way.
    ''' </summary>
    Public Property ComposeMessageSubjectEnabled As Boolean

        Get

            Return _ComposeMessageSubjectEnabled

        End Get

        Set(value As Boolean)

            If _ComposeMessageSubjectEnabled = value Then Return

            _ComposeMessageSubjectEnabled = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Permission and CustomerAccountsButtonEnabled are stored apart; setting permission to False
    ''' does not clear Enabled, so any rule linking the two is kept by callers, not here.
    ''' </summary>
    Public Property CustomerAccountsButtonPermission As Boolean

        Get

            Return _CustomerAccountsButtonPermission

        End Get

        Set(value As Boolean)

            If _CustomerAccountsButtonPermission = value Then Return

            _CustomerAccountsButtonPermission = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property CustomerAccountsButtonEnabled As Boolean

        Get

            Return _CustomerAccountsButtonEnabled

        End Get

        Set(value As Boolean)

            If _CustomerAccountsButtonEnabled = value Then Return

            _CustomerAccountsButtonEnabled = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Stored as a flag only. Setting it changes no visibility or button state in this class.
    ''' </summary>
    Public Property IsFromCustomerAccountButton As Boolean

        Get

            Return _IsFromCustomerAccountButton

        End Get

        Set(value As Boolean)

            If _IsFromCustomerAccountButton = value Then Return

            _IsFromCustomerAccountButton = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Independent of CustomerAccountsButtonEnabled and CustomerAccountVisible; none of these
    ''' setters updates another.
    ''' </summary>
    Public Property StartCustomerAccountButtonEnabled As Boolean

        Get

            Return _StartCustomerAccountButtonEnabled

        End Get

        Set(value As Boolean)

            If _StartCustomerAccountButtonEnabled = value Then Return

            _StartCustomerAccountButtonEnabled = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Each panel visibility flag, from this one through SummaryVisible, is its own field; showing
    ''' one does not hide the others, so callers that want only one panel shown must clear the rest
    ''' themselves.
    ''' </summary>
    Public Property CustomerAccountVisible As Boolean

        Get

            Return _CustomerAccountVisible

        End Get

        Set(value As Boolean)

            If _CustomerAccountVisible = value Then Return

            _CustomerAccountVisible = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' LoyaltyCardVisible is separate from CustomerInfoLoyaltyButton, and RewardsVisible from
    ''' CustomerInfoRewardsButton; setting a panel flag does not touch the matching button flag.
    ''' </summary>
    Public Property LoyaltyCardVisible As Boolean

        Get

            Return _LoyaltyCardVisible

        End Get

        Set(value As Boolean)

            If _LoyaltyCardVisible = value Then Return

            _LoyaltyCardVisible = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property RewardsVisible As Boolean

        Get

            Return _RewardsVisible

        End Get

        Set(value As Boolean)

            If _RewardsVisible = value Then Return

            _RewardsVisible = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property OrderHistoryVisible As Boolean

        Get

            Return _OrderHistoryVisible

        End Get

        Set(value As Boolean)

            If _OrderHistoryVisible = value Then Return

            _OrderHistoryVisible = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property SummaryVisible As Boolean

        Get

            Return _SummaryVisible

        End Get

        Set(value As Boolean)

            If _SummaryVisible = value Then Return

            _SummaryVisible = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Disabling the pad leaves PhoneNumberText as it is, so text already entered stays and no new
    ''' search runs.
    ''' </summary>
    Public Property PhoneNumberPadEnabled As Boolean

        Get

            Return _PhoneNumberPadEnabled

        End Get

        Set(value As Boolean)

            If _PhoneNumberPadEnabled = value Then Return

            _PhoneNumberPadEnabled = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' KeyboardEnabled and KeyboardVisible are separate fields, so the keyboard can be visible but
    ''' disabled, or enabled but hidden.
    ''' </summary>
    Public Property KeyboardEnabled As Boolean

        Get

            Return _KeyboardEnabled

        End Get

        Set(value As Boolean)

            If _KeyboardEnabled = value Then Return

            _KeyboardEnabled = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Hiding the input fields leaves their bound texts, such as AlternatePhoneText, unchanged.
    ''' </summary>
    Public Property InputFieldsVisible As Boolean

        Get

            Return _InputFieldsVisible

        End Get

        Set(value As Boolean)

            If _InputFieldsVisible = value Then Return

            _InputFieldsVisible = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The two caller flags are independent. Nothing here stops both being True, so code that
    ''' branches on them must decide which one wins.
    ''' </summary>
    Public Property CalledFromOrderEntryScreen As Boolean

        Get

            Return _CalledFromOrderEntryScreen

        End Get

        Set(value As Boolean)

            If _CalledFromOrderEntryScreen = value Then Return

            _CalledFromOrderEntryScreen = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CalledFromCallCenterScreen As Boolean

        Get

            Return _CalledFromCallCenterScreen

        End Get

        Set(value As Boolean)

            If _CalledFromCallCenterScreen = value Then Return

            _CalledFromCallCenterScreen = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The Boolean button properties from CustomerInfoOrdersButton through CustomerInfoBlockButton
    ''' each hold one flag per button; what the flag controls is decided by the view's binding, not
    ''' by anything here.
    ''' </summary>
    Public Property CustomerInfoOrdersButton As Boolean

        Get

            Return _CustomerInfoOrdersButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoOrdersButton = value Then Return

            _CustomerInfoOrdersButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoReorderButton As Boolean

        Get

            Return _CustomerInfoReorderButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoReorderButton = value Then Return

            _CustomerInfoReorderButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoLoyaltyButton As Boolean

        Get

            Return _CustomerInfoLoyaltyButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoLoyaltyButton = value Then Return

            _CustomerInfoLoyaltyButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoRewardsButton As Boolean

        Get

            Return _CustomerInfoRewardsButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoRewardsButton = value Then Return

            _CustomerInfoRewardsButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoRouteButton As Boolean

        Get

            Return _CustomerInfoRouteButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoRouteButton = value Then Return

            _CustomerInfoRouteButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoMapButton As Boolean

        Get

            Return _CustomerInfoMapButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoMapButton = value Then Return

            _CustomerInfoMapButton = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoBlockButton As Boolean

        Get

            Return _CustomerInfoBlockButton

        End Get

        Set(value As Boolean)

            If _CustomerInfoBlockButton = value Then Return

            _CustomerInfoBlockButton = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property KeyboardVisible As Boolean

        Get

            Return _KeyboardVisible

        End Get

        Set(value As Boolean)

            If _KeyboardVisible = value Then Return

            _KeyboardVisible = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' AddDeleteAddressVisible, AddAddressButtonVisible and DeleteAddressButtonVisible are
    ''' independent; hiding the outer one leaves both button flags unchanged.
    ''' </summary>
    Public Property AddDeleteAddressVisible As Boolean

        Get

            Return _AddDeleteAddressVisible

        End Get

        Set(value As Boolean)

            If _AddDeleteAddressVisible = value Then Return

            _AddDeleteAddressVisible = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property AddAddressButtonVisible As Boolean

        Get

            Return _AddAddressButtonVisible

        End Get

        Set(value As Boolean)

            If _AddAddressButtonVisible = value Then Return

            _AddAddressButtonVisible = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property DeleteAddressButtonVisible As Boolean

        Get

            Return _DeleteAddressButtonVisible

        End Get

        Set(value As Boolean)

            If _DeleteAddressButtonVisible = value Then Return

            _DeleteAddressButtonVisible = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Despite the name, this holds a Boolean flag, not address text, as do
    ''' CustomerInfoAddressLine3 and CustomerInfoAddressNotes.
    ''' </summary>
    Public Property CustomerInfoAddressLine2 As Boolean

        Get

            Return _CustomerInfoAddressLine2

        End Get

        Set(value As Boolean)

            If _CustomerInfoAddressLine2 = value Then Return

            _CustomerInfoAddressLine2 = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoAddressLine3 As Boolean

        Get

            Return _CustomerInfoAddressLine3

        End Get

        Set(value As Boolean)

            If _CustomerInfoAddressLine3 = value Then Return

            _CustomerInfoAddressLine3 = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerInfoAddressNotes As Boolean

        Get

            Return _CustomerInfoAddressNotes

        End Get

        Set(value As Boolean)

            If _CustomerInfoAddressNotes = value Then Return

            _CustomerInfoAddressNotes = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The text setters use String.Equals rather than the = operator, so Nothing and an empty
    ''' string differ: clearing a never-set value to empty raises one change, where = would treat
    ''' the two as equal and raise none.
    ''' </summary>
    Public Property AlternatePhoneText As String

        Get

            Return _AlternatePhoneText

        End Get

        Set(value As String)

            ' Unlike PhoneNumberText, changing the alternate phone does not start a customer
            ' search.
            If String.Equals(_AlternatePhoneText, value, StringComparison.Ordinal) Then Return

            _AlternatePhoneText = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property UserDefinedField1Label As String

        Get

            Return _UserDefinedField1Label

        End Get

        Set(value As String)

            If String.Equals(_UserDefinedField1Label, value, StringComparison.Ordinal) Then Return

            _UserDefinedField1Label = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property UserDefinedField2Label As String

        Get

            Return _UserDefinedField2Label

        End Get

        Set(value As String)

            If String.Equals(_UserDefinedField2Label, value, StringComparison.Ordinal) Then Return

            _UserDefinedField2Label = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property UserDefinedField3Label As String

        Get

            Return _UserDefinedField3Label

        End Get

        Set(value As String)

            If String.Equals(_UserDefinedField3Label, value, StringComparison.Ordinal) Then Return

            _UserDefinedField3Label = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Changing this text does not change which command the button runs.
    ''' </summary>
    Public Property SendMessageButtonText As String

        Get

            Return _SendMessageButtonText

        End Get

        Set(value As String)

            If String.Equals(_SendMessageButtonText, value, StringComparison.Ordinal) Then Return

            _SendMessageButtonText = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Kept as a string and passed through unchanged; nothing here parses it, so a malformed value
    ''' only shows up where the view uses it.
    ''' </summary>
    Public Property EmailSmsButtonIconData As String

        Get

            Return _EmailSmsButtonIconData

        End Get

        Set(value As String)

            If String.Equals(_EmailSmsButtonIconData, value, StringComparison.Ordinal) Then Return

            _EmailSmsButtonIconData = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Subject, body and recipient are stored separately and never checked against each other.
    ''' Nothing here requires a recipient before a body is set.
    ''' </summary>
    Public Property EmailSmsMessageBody As String

        Get

            Return _EmailSmsMessageBody

        End Get

        Set(value As String)

            If String.Equals(_EmailSmsMessageBody, value, StringComparison.Ordinal) Then Return

            _EmailSmsMessageBody = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The setter does not check ComposeMessageSubjectEnabled, so code can still write the subject
    ''' while the flag is False.
    ''' </summary>
    Public Property EmailSmsMessageSubject As String

        Get

            Return _EmailSmsMessageSubject

        End Get

        Set(value As String)

            If String.Equals(_EmailSmsMessageSubject, value, StringComparison.Ordinal) Then Return

            _EmailSmsMessageSubject = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Any string is accepted; no email-address or phone-number format check happens here.
    ''' </summary>
    Public Property EmailSmsMessageRecipient As String

        Get

            Return _EmailSmsMessageRecipient

        End Get

        Set(value As String)

            If String.Equals(_EmailSmsMessageRecipient, value, StringComparison.Ordinal) Then Return

            _EmailSmsMessageRecipient = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property EmailSmsHeader As String

        Get

            Return _EmailSmsHeader

        End Get

        Set(value As String)

            If String.Equals(_EmailSmsHeader, value, StringComparison.Ordinal) Then Return

            _EmailSmsHeader = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' Plain storage: setting a URL here neither validates it nor navigates to it.
    ''' </summary>
    Public Property CurrentUrl As String

        Get

            Return _CurrentUrl

        End Get

        Set(value As String)

            If String.Equals(_CurrentUrl, value, StringComparison.Ordinal) Then Return

            _CurrentUrl = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' This text and CustomerAccountPaymentOrderId are set separately; changing the order id does
    ''' not refresh this text.
    ''' </summary>
    Public Property CustomerAccountPaymentText As String

        Get

            Return _CustomerAccountPaymentText

        End Get

        Set(value As String)

            If String.Equals(_CustomerAccountPaymentText, value, StringComparison.Ordinal) Then Return

            _CustomerAccountPaymentText = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property ContinueButtonText As String

        Get

            Return _ContinueButtonText

        End Get

        Set(value As String)

            If String.Equals(_ContinueButtonText, value, StringComparison.Ordinal) Then Return

            _ContinueButtonText = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Stored as text only; changing it starts no lookup or map request from here.
    ''' </summary>
    Public Property MapOriginAddress As String

        Get

            Return _MapOriginAddress

        End Get

        Set(value As String)

            If String.Equals(_MapOriginAddress, value, StringComparison.Ordinal) Then Return

            _MapOriginAddress = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Colour values are kept as strings and not parsed here. A malformed value is only noticed by
    ''' whatever consumes it.
    ''' </summary>
    Public Property StateBackground As String

        Get

            Return _StateBackground

        End Get

        Set(value As String)

            If String.Equals(_StateBackground, value, StringComparison.Ordinal) Then Return

            _StateBackground = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' PhoneNumberBackground and PhoneNumberForeground are set one at a time, each raising its own
    ''' change, so a handler that runs between the two assignments sees a new background with the
    ''' old foreground.
    ''' </summary>
    Public Property PhoneNumberBackground As String

        Get

            Return _PhoneNumberBackground

        End Get

        Set(value As String)

            If String.Equals(_PhoneNumberBackground, value, StringComparison.Ordinal) Then Return

            _PhoneNumberBackground = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property PhoneNumberForeground As String

        Get

            Return _PhoneNumberForeground

        End Get

        Set(value As String)

            If String.Equals(_PhoneNumberForeground, value, StringComparison.Ordinal) Then Return

            _PhoneNumberForeground = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property AddDeleteAddressPromptText As String

        Get

            Return _AddDeleteAddressPromptText

        End Get

        Set(value As String)

            ' The prompt text is independent of AddDeleteAddressVisible; changing the text does
            ' not show the prompt.
            If String.Equals(_AddDeleteAddressPromptText, value, StringComparison.Ordinal) Then Return

            _AddDeleteAddressPromptText = value

            OnPropertyChanged()

        End Set

    End Property
    ''' <summary>
    ''' Stored as given. Nothing here checks that the id refers to an order, and zero or a negative
    ''' id is accepted like any other value.
    ''' </summary>
    Public Property CustomerAccountPaymentOrderId As Integer

        Get

            Return _CustomerAccountPaymentOrderId

        End Get

        Set(value As Integer)

            ' Worked example: from 0, setting 42 stores and notifies, and setting 42 again returns
            ' here with no event.
            If _CustomerAccountPaymentOrderId = value Then Return

            _CustomerAccountPaymentOrderId = value

            OnPropertyChanged()

        End Set

    End Property

    ''' <summary>
    ''' The three limits are independent. Nothing here checks their range, orders them against each
    ''' other or rejects zero or negative values.
    ''' </summary>
    Public Property CustomerAccountLimit1 As Integer

        Get

            Return _CustomerAccountLimit1

        End Get

        Set(value As Integer)

            ' Worked example: with Limit1 at 100, assigning 100 raises nothing, while assigning 50
            ' notifies only CustomerAccountLimit1 and leaves Limit2 and Limit3 untouched, even if
            ' they now exceed it.
            If _CustomerAccountLimit1 = value Then Return

            _CustomerAccountLimit1 = value

            OnPropertyChanged()

        End Set

    End Property

    Public Property CustomerAccountLimit2 As Integer

        Get

            Return _CustomerAccountLimit2

        End Get

        Set(value As Integer)

            If _CustomerAccountLimit2 = value Then Return

            _CustomerAccountLimit2 = value

            OnPropertyChanged()

        End Set

    End Property
    Public Property CustomerAccountLimit3 As Integer

        Get

            Return _CustomerAccountLimit3

        End Get

        Set(value As Integer)

            If _CustomerAccountLimit3 = value Then Return

            _CustomerAccountLimit3 = value

            ' Like every setter in this class, this notifies only after the store, so a handler
            ' for CustomerAccountLimit3 reads the new limit.
            OnPropertyChanged()

        End Set

    End Property


End Class
End Namespace
