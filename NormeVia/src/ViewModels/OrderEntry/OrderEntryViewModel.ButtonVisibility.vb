' Keeps the order-entry view model's on/off flags for buttons, panels, prompts and messages, each
' a Boolean property over its own field. Every setter compares the incoming value with the stored
' one and returns early when they match. Otherwise it stores the value and then calls the
' inherited OnPropertyChanged with the property's own name. No flag reads or writes another, so
' any rule such as showing one panel while hiding a second is kept only by the code that assigns
' them. Assigning several flags in a row raises one notification for each flag that actually
' changed, in the order they were assigned.
Imports NormeVia.ViewModels.Base

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Visibility Values"
    'IMPORTANT: if you would like these to be notify, you RAISE OnPropertyChanged
    ''' <summary>
    ''' Every flag in this region follows the same three-part pattern: a Boolean backing field, a
    ''' getter that returns it, and a setter that notifies only on a real change. A new flag should
    ''' copy all three parts, because a setter that only assigns the field leaves the screen showing
    ''' the old state.
    ''' </summary>
    Public Property RequiredModifierMessageVisible() As Boolean    'Needs to be a notify property
        Get
            ' The getter returns the stored field and computes nothing. Code inside the class that
            ' writes the field directly, instead of going through this property, changes what the
            ' getter returns without any notification reaching listeners.
            Return _RequiredModifierMessageVisible
        End Get
        Set(ByVal value As Boolean)
            ' Worked case: with the field False, assigning False leaves here and raises nothing,
            ' while assigning True passes the check. Exit Property leaves the setter at once, so
            ' neither the store nor the notification below runs.
            If _RequiredModifierMessageVisible = value Then Exit Property
            ' The store comes before the notification so that a listener reading
            ' RequiredModifierMessageVisible while handling the change already sees the new value.
            ' Swapping these two lines would hand that listener the old one.
            _RequiredModifierMessageVisible = value
            ' NameOf yields "RequiredModifierMessageVisible" at compile time, so renaming the
            ' property keeps the notified name in step. A typed-out string would stop matching
            ' after a rename without any compiler error.
            OnPropertyChanged(NameOf(RequiredModifierMessageVisible))
        End Set
    End Property

    ''' <summary>
    ''' Setting this flag changes only the stored Boolean and raises its notification. No refund is
    ''' started or cancelled by the property itself.
    ''' </summary>
    Public Property RefundConfirmationVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RefundConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            ' Because an equal value returns early, a listener that reacts to the notification by
            ' assigning the same value back does not start a second round of notifications.
            If _RefundConfirmationVisible = value Then Exit Property
            _RefundConfirmationVisible = value
            OnPropertyChanged(NameOf(RefundConfirmationVisible))
        End Set
    End Property

    ''' <summary>
    ''' Only records whether the message is shown. The condition that makes it True or False is
    ''' decided by whichever code assigns it, and clearing it takes an explicit assignment of False.
    ''' </summary>
    Public Property TimeBasedOrderItemsErrorVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TimeBasedOrderItemsErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _TimeBasedOrderItemsErrorVisible = value Then Exit Property
            _TimeBasedOrderItemsErrorVisible = value
            OnPropertyChanged(NameOf(TimeBasedOrderItemsErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' HalfQtyButtonVisible, ThirdQtyButtonVisible, FourthQtyButtonVisible and
    ''' FifthQtyButtonVisible are four separate flags. Showing one does not hide the others, so code
    ''' that wants a single fraction button showing must set all four.
    ''' </summary>
    Public Property HalfQtyButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _HalfQtyButtonVisible
        End Get
        Set(ByVal value As Boolean)
            ' Reassigning the current value, for example True twice in a row during a refresh,
            ' costs one comparison and raises no notification, so callers may reassign it freely.
            If _HalfQtyButtonVisible = value Then Exit Property
            _HalfQtyButtonVisible = value
            OnPropertyChanged(NameOf(HalfQtyButtonVisible))
        End Set
    End Property

    Public Property ThirdQtyButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _ThirdQtyButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _ThirdQtyButtonVisible = value Then Exit Property
            _ThirdQtyButtonVisible = value
            OnPropertyChanged(NameOf(ThirdQtyButtonVisible))
        End Set
    End Property

    Public Property FourthQtyButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _FourthQtyButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _FourthQtyButtonVisible = value Then Exit Property
            _FourthQtyButtonVisible = value
            OnPropertyChanged(NameOf(FourthQtyButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' Worked case for the four quantity flags: starting from all False, setting Half and Third to
    ''' True raises two notifications. Setting all four to False then raises only two more, for Half
    ''' and Third, because Fourth and Fifth were already False.
    ''' </summary>
    Public Property FifthQtyButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _FifthQtyButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _FifthQtyButtonVisible = value Then Exit Property
            _FifthQtyButtonVisible = value
            OnPropertyChanged(NameOf(FifthQtyButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' Independent of OrderTypesVisible, BarRecipiesVisible and the other panel flags. Setting it
    ''' True leaves those exactly as they were.
    ''' </summary>
    Public Property SearchVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SearchVisible
        End Get
        Set(ByVal value As Boolean)
            If _SearchVisible = value Then Exit Property
            _SearchVisible = value
            OnPropertyChanged(NameOf(SearchVisible))
        End Set
    End Property

    ''' <summary>
    ''' LineItemDiscountClearButtonVisible and LineItemDiscountVisible are stored separately. The
    ''' clear button can therefore be True while the discount panel is False unless the assigning
    ''' code sets both.
    ''' </summary>
    Public Property LineItemDiscountClearButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LineItemDiscountClearButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _LineItemDiscountClearButtonVisible = value Then Exit Property
            _LineItemDiscountClearButtonVisible = value
            OnPropertyChanged(NameOf(LineItemDiscountClearButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' Has no trailing note like its neighbours, yet its setter performs the same compare, store
    ''' and notify steps, so it notifies exactly as they do.
    ''' </summary>
    Public Property LineItemDiscountVisible() As Boolean
        Get
            Return _LineItemDiscountVisible
        End Get
        Set(ByVal value As Boolean)
            If _LineItemDiscountVisible = value Then Exit Property
            _LineItemDiscountVisible = value
            OnPropertyChanged(NameOf(LineItemDiscountVisible))
        End Set
    End Property


    ''' <summary>
    ''' The tablet flags, CancelTabletButtonVisible, TabletSettingsButtonVisible,
    ''' TabletSettingsVisible and TabletSettleButtonVisible, share no code. Each notifies only under
    ''' its own name.
    ''' </summary>
    Public Property CancelTabletButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CancelTabletButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CancelTabletButtonVisible = value Then Exit Property
            _CancelTabletButtonVisible = value
            OnPropertyChanged(NameOf(CancelTabletButtonVisible))
        End Set
    End Property

    Public Property ServerBankButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _ServerBankButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _ServerBankButtonVisible = value Then Exit Property
            _ServerBankButtonVisible = value
            OnPropertyChanged(NameOf(ServerBankButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' TabletSettingsButtonVisible and TabletSettingsVisible can be True or False in any
    ''' combination, since neither setter reads the other.
    ''' </summary>
    Public Property TabletSettingsButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TabletSettingsButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _TabletSettingsButtonVisible = value Then Exit Property
            _TabletSettingsButtonVisible = value
            OnPropertyChanged(NameOf(TabletSettingsButtonVisible))
        End Set
    End Property

    Public Property TabletSettingsVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TabletSettingsVisible
        End Get
        Set(ByVal value As Boolean)
            If _TabletSettingsVisible = value Then Exit Property
            _TabletSettingsVisible = value
            OnPropertyChanged(NameOf(TabletSettingsVisible))
        End Set
    End Property


    Public Property GratuityAmountErrorVisible() As Boolean    'Needs to be a notify property
        Get
            Return _GratuityAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _GratuityAmountErrorVisible = value Then Exit Property
            _GratuityAmountErrorVisible = value
            OnPropertyChanged(NameOf(GratuityAmountErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' Six gratuity flags sit in this region: GratuityAmountErrorVisible, GratuityNumberPadVisible,
    ''' GratuityButtonVisible, GratuityVisible, AutomaticGratuityVisible and GratuityButtonsVisible.
    ''' None of their setters touches the others.
    ''' </summary>
    Public Property GratuityNumberPadVisible() As Boolean    'Needs to be a notify property
        Get
            Return _GratuityNumberPadVisible
        End Get
        Set(ByVal value As Boolean)
            If _GratuityNumberPadVisible = value Then Exit Property
            _GratuityNumberPadVisible = value
            OnPropertyChanged(NameOf(GratuityNumberPadVisible))
        End Set
    End Property


    ''' <summary>
    ''' Confirmation flags such as this one, RefundConfirmationVisible and
    ''' CompOrderConfirmationVisible hold only the shown or hidden state. Any answer given to the
    ''' confirmation is not stored in this property.
    ''' </summary>
    Public Property SettleOrderConfirmationVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SettleOrderConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _SettleOrderConfirmationVisible = value Then Exit Property
            _SettleOrderConfirmationVisible = value
            OnPropertyChanged(NameOf(SettleOrderConfirmationVisible))
        End Set
    End Property


    ''' <summary>
    ''' OnPropertyChanged receives only the name OrderTotalVisible, not the value. Listeners must
    ''' read the property to learn what changed, which is why the field is already updated when the
    ''' call is made.
    ''' </summary>
    Public Property OrderTotalVisible() As Boolean    'Needs to be a notify property
        Get
            Return _OrderTotalVisible
        End Get
        Set(ByVal value As Boolean)
            If _OrderTotalVisible = value Then Exit Property
            _OrderTotalVisible = value
            OnPropertyChanged(NameOf(OrderTotalVisible))
        End Set
    End Property

    Public Property CompOrderConfirmationVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CompOrderConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _CompOrderConfirmationVisible = value Then Exit Property
            _CompOrderConfirmationVisible = value
            OnPropertyChanged(NameOf(CompOrderConfirmationVisible))
        End Set
    End Property

    Public Property CompOrderButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CompOrderButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CompOrderButtonVisible = value Then Exit Property
            _CompOrderButtonVisible = value
            OnPropertyChanged(NameOf(CompOrderButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' CompItemButtonVisible and CompItemUndoButtonVisible are kept apart. If both are set True,
    ''' both stay True, because neither setter clears the other.
    ''' </summary>
    Public Property CompItemButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CompItemButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CompItemButtonVisible = value Then Exit Property
            _CompItemButtonVisible = value
            OnPropertyChanged(NameOf(CompItemButtonVisible))
        End Set
    End Property

    Public Property CompItemUndoButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CompItemUndoButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CompItemUndoButtonVisible = value Then Exit Property
            _CompItemUndoButtonVisible = value
            OnPropertyChanged(NameOf(CompItemUndoButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' Holds only the shown state. No weight value is read, checked or changed when this flag is
    ''' assigned.
    ''' </summary>
    Public Property WeightChangeVisible() As Boolean    'Needs to be a notify property
        Get
            Return _WeightChangeVisible
        End Get
        Set(ByVal value As Boolean)
            If _WeightChangeVisible = value Then Exit Property
            _WeightChangeVisible = value
            OnPropertyChanged(NameOf(WeightChangeVisible))
        End Set
    End Property

    Public Property OrderTypesVisible() As Boolean    'Needs to be a notify property
        Get
            Return _OrderTypesVisible
        End Get
        Set(ByVal value As Boolean)
            If _OrderTypesVisible = value Then Exit Property
            _OrderTypesVisible = value
            OnPropertyChanged(NameOf(OrderTypesVisible))
        End Set
    End Property

    Public Property ReturnToInventoryVisible() As Boolean    'Needs to be a notify property
        Get
            Return _ReturnToInventoryVisible
        End Get
        Set(ByVal value As Boolean)
            If _ReturnToInventoryVisible = value Then Exit Property
            _ReturnToInventoryVisible = value
            OnPropertyChanged(NameOf(ReturnToInventoryVisible))
        End Set
    End Property

    ''' <summary>
    ''' SelectedBarRecipeVisible and BarRecipiesVisible are separate flags, so showing the selected
    ''' entry does not hide the list.
    ''' </summary>
    Public Property SelectedBarRecipeVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SelectedBarRecipeVisible
        End Get
        Set(ByVal value As Boolean)
            If _SelectedBarRecipeVisible = value Then Exit Property
            _SelectedBarRecipeVisible = value
            OnPropertyChanged(NameOf(SelectedBarRecipeVisible))
        End Set
    End Property

    ''' <summary>
    ''' BarRecipiesVisible is the exact string that NameOf produces and that listeners receive.
    ''' Anything matching the property by name must use this spelling.
    ''' </summary>
    Public Property BarRecipiesVisible() As Boolean    'Needs to be a notify property
        Get
            Return _BarRecipiesVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarRecipiesVisible = value Then Exit Property
            _BarRecipiesVisible = value
            OnPropertyChanged(NameOf(BarRecipiesVisible))
        End Set
    End Property


    ''' <summary>
    ''' Distinct from CancelTabletButtonVisible. Each has its own field and its own notification
    ''' name, so hiding one leaves the other as it was.
    ''' </summary>
    Public Property CancelButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CancelButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CancelButtonVisible = value Then Exit Property
            _CancelButtonVisible = value
            OnPropertyChanged(NameOf(CancelButtonVisible))
        End Set
    End Property


    Public Property CashButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CashButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CashButtonVisible = value Then Exit Property
            _CashButtonVisible = value
            OnPropertyChanged(NameOf(CashButtonVisible))
        End Set
    End Property


    Public Property ChangeTableButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _ChangeTableButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _ChangeTableButtonVisible = value Then Exit Property
            _ChangeTableButtonVisible = value
            OnPropertyChanged(NameOf(ChangeTableButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' CashButtonVisible and CreditButtonVisible are set independently, so both, either or neither
    ''' may be showing.
    ''' </summary>
    Public Property CreditButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CreditButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _CreditButtonVisible = value Then Exit Property
            _CreditButtonVisible = value
            OnPropertyChanged(NameOf(CreditButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' Has no link to LineItemDiscountVisible or LineItemDiscountClearButtonVisible. Hiding this
    ''' flag leaves both of those unchanged.
    ''' </summary>
    Public Property DiscountButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _DiscountButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _DiscountButtonVisible = value Then Exit Property
            _DiscountButtonVisible = value
            OnPropertyChanged(NameOf(DiscountButtonVisible))
        End Set
    End Property


    Public Property EditCustomerButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _EditCustomerButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _EditCustomerButtonVisible = value Then Exit Property
            _EditCustomerButtonVisible = value
            OnPropertyChanged(NameOf(EditCustomerButtonVisible))
        End Set
    End Property


    Public Property GratuityButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _GratuityButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _GratuityButtonVisible = value Then Exit Property
            _GratuityButtonVisible = value
            OnPropertyChanged(NameOf(GratuityButtonVisible))
        End Set
    End Property


    Public Property HoldAllButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _HoldAllButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _HoldAllButtonVisible = value Then Exit Property
            _HoldAllButtonVisible = value
            OnPropertyChanged(NameOf(HoldAllButtonVisible))
        End Set
    End Property


    Public Property InfoButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _InfoButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _InfoButtonVisible = value Then Exit Property
            _InfoButtonVisible = value
            OnPropertyChanged(NameOf(InfoButtonVisible))
        End Set
    End Property


    Public Property NameButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _NameButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _NameButtonVisible = value Then Exit Property
            _NameButtonVisible = value
            OnPropertyChanged(NameOf(NameButtonVisible))
        End Set
    End Property


    Public Property LogoutButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LogoutButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _LogoutButtonVisible = value Then Exit Property
            _LogoutButtonVisible = value
            OnPropertyChanged(NameOf(LogoutButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' Loyalty and rewards have parallel sets of flags: button, card and card info, plus
    ''' RewardsQRCodeScanVisible, RewardsCardNumberPadVisible, LoyaltyCardNotFoundVisible and
    ''' LoyaltyCardErrorVisible. Nothing in these setters lets one set affect the other.
    ''' </summary>
    Public Property LoyaltyButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LoyaltyButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyButtonVisible = value Then Exit Property
            _LoyaltyButtonVisible = value
            OnPropertyChanged(NameOf(LoyaltyButtonVisible))
        End Set
    End Property

    Public Property RewardsButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RewardsButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsButtonVisible = value Then Exit Property
            _RewardsButtonVisible = value
            OnPropertyChanged(NameOf(RewardsButtonVisible))
        End Set
    End Property

    Public Property AddNoteButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _AddNoteButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _AddNoteButtonVisible = value Then Exit Property
            _AddNoteButtonVisible = value
            OnPropertyChanged(NameOf(AddNoteButtonVisible))
        End Set
    End Property

    Public Property MiscButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _MiscButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _MiscButtonVisible = value Then Exit Property
            _MiscButtonVisible = value
            OnPropertyChanged(NameOf(MiscButtonVisible))
        End Set
    End Property

    Public Property RecallButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RecallButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RecallButtonVisible = value Then Exit Property
            _RecallButtonVisible = value
            OnPropertyChanged(NameOf(RecallButtonVisible))
        End Set
    End Property

    Public Property RetailButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RetailButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RetailButtonVisible = value Then Exit Property
            _RetailButtonVisible = value
            OnPropertyChanged(NameOf(RetailButtonVisible))
        End Set
    End Property

    Public Property TimeButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TimeButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _TimeButtonVisible = value Then Exit Property
            _TimeButtonVisible = value
            OnPropertyChanged(NameOf(TimeButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' SettleButtonVisible and TabletSettleButtonVisible are separate, so a change of layout that
    ''' moves the settle action needs both flags assigned.
    ''' </summary>
    Public Property SettleButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SettleButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _SettleButtonVisible = value Then Exit Property
            _SettleButtonVisible = value
            OnPropertyChanged(NameOf(SettleButtonVisible))
        End Set
    End Property

    Public Property TabletSettleButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TabletSettleButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _TabletSettleButtonVisible = value Then Exit Property
            _TabletSettleButtonVisible = value
            OnPropertyChanged(NameOf(TabletSettleButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' SubmitButtonSmallVisible and SubmitButtonLargeVisible are independent. If a layout should
    ''' show exactly one, the assigning code must set one True and the other False, and listeners
    ''' then get two notifications.
    ''' </summary>
    Public Property SubmitButtonSmallVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SubmitButtonSmallVisible
        End Get
        Set(ByVal value As Boolean)
            If _SubmitButtonSmallVisible = value Then Exit Property
            _SubmitButtonSmallVisible = value
            OnPropertyChanged(NameOf(SubmitButtonSmallVisible))
        End Set
    End Property

    Public Property SubmitButtonLargeVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SubmitButtonLargeVisible
        End Get
        Set(ByVal value As Boolean)
            If _SubmitButtonLargeVisible = value Then Exit Property
            _SubmitButtonLargeVisible = value
            OnPropertyChanged(NameOf(SubmitButtonLargeVisible))
        End Set
    End Property


    Public Property TransferButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _TransferButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _TransferButtonVisible = value Then Exit Property
            _TransferButtonVisible = value
            OnPropertyChanged(NameOf(TransferButtonVisible))
        End Set
    End Property

    Public Property LoyaltyCardVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LoyaltyCardVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyCardVisible = value Then Exit Property
            _LoyaltyCardVisible = value
            OnPropertyChanged(NameOf(LoyaltyCardVisible))
        End Set
    End Property

    Public Property RewardsCardVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RewardsCardVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsCardVisible = value Then Exit Property
            _RewardsCardVisible = value
            OnPropertyChanged(NameOf(RewardsCardVisible))
        End Set
    End Property

    ''' <summary>
    ''' RewardsQRCodeScanVisible and RewardsCardNumberPadVisible can both be True at once. Any
    ''' switch from scanning to typed entry must assign both.
    ''' </summary>
    Public Property RewardsQRCodeScanVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RewardsQRCodeScanVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsQRCodeScanVisible = value Then Exit Property
            _RewardsQRCodeScanVisible = value
            OnPropertyChanged(NameOf(RewardsQRCodeScanVisible))
        End Set
    End Property

    Public Property RewardsCardNumberPadVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RewardsCardNumberPadVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsCardNumberPadVisible = value Then Exit Property
            _RewardsCardNumberPadVisible = value
            OnPropertyChanged(NameOf(RewardsCardNumberPadVisible))
        End Set
    End Property

    Public Property RewardsCardInfoVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RewardsCardInfoVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsCardInfoVisible = value Then Exit Property
            _RewardsCardInfoVisible = value
            OnPropertyChanged(NameOf(RewardsCardInfoVisible))
        End Set
    End Property

    Public Property LoyaltyCardInfoVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LoyaltyCardInfoVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyCardInfoVisible = value Then Exit Property
            _LoyaltyCardInfoVisible = value
            OnPropertyChanged(NameOf(LoyaltyCardInfoVisible))
        End Set
    End Property

    ''' <summary>
    ''' LoyaltyCardNotFoundVisible and LoyaltyCardErrorVisible can both be True at once, since
    ''' nothing here makes them exclusive.
    ''' </summary>
    Public Property LoyaltyCardNotFoundVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LoyaltyCardNotFoundVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyCardNotFoundVisible = value Then Exit Property
            _LoyaltyCardNotFoundVisible = value
            OnPropertyChanged(NameOf(LoyaltyCardNotFoundVisible))
        End Set
    End Property


    Public Property LoyaltyCardErrorVisible() As Boolean    'Needs to be a notify property
        Get
            Return _LoyaltyCardErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyCardErrorVisible = value Then Exit Property
            _LoyaltyCardErrorVisible = value
            OnPropertyChanged(NameOf(LoyaltyCardErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' Holds only whether the message shows. No limit or tab amount is compared here; the caller
    ''' decides when the flag turns True.
    ''' </summary>
    Public Property BarTabOverLimitVisible() As Boolean    'Needs to be a notify property
        Get
            Return _BarTabOverLimitVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarTabOverLimitVisible = value Then Exit Property
            _BarTabOverLimitVisible = value
            OnPropertyChanged(NameOf(BarTabOverLimitVisible))
        End Set
    End Property


    Public Property GratuityVisible() As Boolean    'Needs to be a notify property
        Get
            Return _GratuityVisible
        End Get
        Set(ByVal value As Boolean)
            If _GratuityVisible = value Then Exit Property
            _GratuityVisible = value
            OnPropertyChanged(NameOf(GratuityVisible))
        End Set
    End Property

    Public Property AutomaticGratuityVisible() As Boolean    'Needs to be a notify property
        Get
            Return _AutomaticGratuityVisible
        End Get
        Set(ByVal value As Boolean)
            If _AutomaticGratuityVisible = value Then Exit Property
            _AutomaticGratuityVisible = value
            OnPropertyChanged(NameOf(AutomaticGratuityVisible))
        End Set
    End Property


    ''' <summary>
    ''' GratuityButtonsVisible differs from GratuityButtonVisible by one letter, and NameOf makes
    ''' each notify under its own spelling. A listener keyed to the wrong one never sees this
    ''' change.
    ''' </summary>
    Public Property GratuityButtonsVisible() As Boolean    'Needs to be a notify property
        Get
            Return _GratuityButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _GratuityButtonsVisible = value Then Exit Property
            _GratuityButtonsVisible = value
            OnPropertyChanged(NameOf(GratuityButtonsVisible))
        End Set
    End Property


    Public Property OrderInfoVisible() As Boolean    'Needs to be a notify property
        Get
            Return _OrderInfoVisible
        End Get
        Set(ByVal value As Boolean)
            If _OrderInfoVisible = value Then Exit Property
            _OrderInfoVisible = value
            OnPropertyChanged(NameOf(OrderInfoVisible))
        End Set
    End Property


    ''' <summary>
    ''' Separate from EditCustomerButtonVisible. Each notifies only under its own name.
    ''' </summary>
    Public Property EditButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _EditButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _EditButtonVisible = value Then Exit Property
            _EditButtonVisible = value
            OnPropertyChanged(NameOf(EditButtonVisible))
        End Set
    End Property


    Public Property RemoveItemButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RemoveItemButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RemoveItemButtonVisible = value Then Exit Property
            _RemoveItemButtonVisible = value
            OnPropertyChanged(NameOf(RemoveItemButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' Swapping the remove and undo buttons takes two assignments and two notifications. Between
    ''' them, a listener handling the first sees both flags True or both False for a moment,
    ''' depending on which is set first.
    ''' </summary>
    Public Property RemoveItemUndoButtonVisible() As Boolean    'Needs to be a notify property
        Get
            Return _RemoveItemUndoButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RemoveItemUndoButtonVisible = value Then Exit Property
            _RemoveItemUndoButtonVisible = value
            OnPropertyChanged(NameOf(RemoveItemUndoButtonVisible))
        End Set
    End Property

    Public Property CombineOrderVisible() As Boolean    'Needs to be a notify property
        Get
            Return _CombineOrderVisible
        End Get
        Set(ByVal value As Boolean)
            If _CombineOrderVisible = value Then Exit Property
            _CombineOrderVisible = value
            OnPropertyChanged(NameOf(CombineOrderVisible))
        End Set
    End Property

    ''' <summary>
    ''' SplitMethodVisible and SplitEvenVisible are stored apart. Moving from one to the other takes
    ''' two assignments, and listeners are told in the same order those assignments run.
    ''' </summary>
    Public Property SplitMethodVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SplitMethodVisible
        End Get
        Set(ByVal value As Boolean)
            If _SplitMethodVisible = value Then Exit Property
            _SplitMethodVisible = value
            OnPropertyChanged(NameOf(SplitMethodVisible))
        End Set
    End Property

    Public Property SplitEvenVisible() As Boolean    'Needs to be a notify property
        Get
            Return _SplitEvenVisible
        End Get
        Set(ByVal value As Boolean)
            If _SplitEvenVisible = value Then Exit Property
            _SplitEvenVisible = value
            ' Like every setter in this region, the notification is the last step, so by the time
            ' it runs the field already holds the value a listener will read.
            OnPropertyChanged(NameOf(SplitEvenVisible))
        End Set
    End Property

#End Region

End Class
End Namespace
