' Holds the order-entry screen's state as bindable properties, each with a getter that returns its
' backing field and a setter that returns early when the new value equals the stored one, and
' otherwise stores it and calls OnPropertyChanged with the property's own name. Strings are
' compared with the shared String.Equals. Boolean, Integer, Double and enum values are compared
' with "=", and the BarRecipe, RegularMenu and Ticket references with Object.Equals. Every setter
' touches only its own field: none validates, trims, clamps or converts its value, and none
' updates a related property. Callers that change several related values raise one notification
' per changed property, in the order they assign them, and listeners can observe the mixed states
' in between.
Imports LormeTia
Imports NormeVia.ViewModels.Base

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Bindable Properties"

    ''' <summary>
    ''' The text is stored exactly as given, with no trimming or parsing, so "2.5" and " 2.5" are
    ''' different values. Moving from one to the other stores the new text and raises a
    ''' notification, even though both read as the same weight.
    ''' </summary>
    Public Property ManualWeightText As String
        Get
            Return _ManualWeightText
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals compares ordinally and is case-sensitive. Nothing equals
            ' Nothing, but Nothing and "" are not equal, so changing from Nothing to "" raises a
            ' notification. A change only in case, such as "lb" to "LB", also raises one.
            If String.Equals(_ManualWeightText, value) Then Return
            _ManualWeightText = value
            ' The event is raised after the field is written, so a handler that reads
            ' ManualWeightText sees the new text. Raising it before the assignment would give
            ' listeners the stale value. NameOf keeps the event's name tied to the property
            ' through a rename, and bindings match on that string.
            OnPropertyChanged(NameOf(ManualWeightText))
        End Set
    End Property

    Public Property RefundReturnToInventory As Boolean
        Get
            Return _RefundReturnToInventory
        End Get
        Set(ByVal value As Boolean)
            ' The early return means assigning the current value raises no PropertyChanged. A
            ' two-way binding that writes back the value it just received stops here instead of
            ' echoing. The field starts False, so assigning False before any other value raises
            ' nothing.
            If _RefundReturnToInventory = value Then Return
            _RefundReturnToInventory = value
            OnPropertyChanged(NameOf(RefundReturnToInventory))
        End Set
    End Property

    ''' <summary>
    ''' Assigning True twice in a row raises one notification. The first call stores True and
    ''' notifies; the second finds the field already True and returns before OnPropertyChanged.
    ''' </summary>
    Public Property IsMiscModifier As Boolean
        Get
            Return _IsMiscModifier
        End Get
        Set(ByVal value As Boolean)
            If _IsMiscModifier = value Then Return
            _IsMiscModifier = value
            OnPropertyChanged(NameOf(IsMiscModifier))
        End Set
    End Property

    ''' <summary>
    ''' Every change to the text, such as typing "ab" after "a", raises one notification. Writing
    ''' the same text back, for instance re-pasting "ab" over "ab", raises none. A trailing space
    ''' makes a different value and does notify.
    ''' </summary>
    Public Property SearchQuery As String
        Get
            Return _SearchQuery
        End Get
        Set(ByVal value As String)
            If String.Equals(_SearchQuery, value) Then Return
            _SearchQuery = value
            OnPropertyChanged(NameOf(SearchQuery))
        End Set
    End Property

    ''' <summary>
    ''' SearchRegularMenuSelected and SearchBarMenuSelected are separate fields with separate
    ''' setters. Setting one to True does not clear the other, so both can read True together unless
    ''' callers set the other to False themselves.
    ''' </summary>
    Public Property SearchRegularMenuSelected As Boolean
        Get
            Return _SearchRegularMenuSelected
        End Get
        Set(ByVal value As Boolean)
            If _SearchRegularMenuSelected = value Then Return
            _SearchRegularMenuSelected = value
            OnPropertyChanged(NameOf(SearchRegularMenuSelected))
        End Set
    End Property

    Public Property SearchBarMenuSelected As Boolean
        Get
            Return _SearchBarMenuSelected
        End Get
        Set(ByVal value As Boolean)
            If _SearchBarMenuSelected = value Then Return
            _SearchBarMenuSelected = value
            OnPropertyChanged(NameOf(SearchBarMenuSelected))
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the flag and notifies; it starts nothing and writes no setting
    ''' itself. Any effect of the value comes from code that reads this property or handles its
    ''' notification.
    ''' </summary>
    Public Property TabletStartWithWindows As Boolean
        Get
            Return _TabletStartWithWindows
        End Get
        Set(ByVal value As Boolean)
            If _TabletStartWithWindows = value Then Return
            _TabletStartWithWindows = value
            OnPropertyChanged(NameOf(TabletStartWithWindows))
        End Set
    End Property

    Public Property IsWeightChange As Boolean
        Get
            Return _IsWeightChange
        End Get
        Set(ByVal value As Boolean)
            If _IsWeightChange = value Then Return
            _IsWeightChange = value
            OnPropertyChanged(NameOf(IsWeightChange))
        End Set
    End Property

    ''' <summary>
    ''' The three line-item discount strings are display text with no parsing, so "5" and "5.00"
    ''' count as different values and switching between them raises a notification. Updating the
    ''' header, current text and amount text one after another raises up to three notifications, one
    ''' for each value that changed.
    ''' </summary>
    Public Property LineItemDiscountNumberPadHeader As String
        Get
            Return _LineItemDiscountNumberPadHeader
        End Get
        Set(ByVal value As String)
            If String.Equals(_LineItemDiscountNumberPadHeader, value) Then Return
            _LineItemDiscountNumberPadHeader = value
            OnPropertyChanged(NameOf(LineItemDiscountNumberPadHeader))
        End Set
    End Property

    Public Property CurrentLineItemDiscountText As String
        Get
            Return _CurrentLineItemDiscountText
        End Get
        Set(ByVal value As String)
            If String.Equals(_CurrentLineItemDiscountText, value) Then Return
            _CurrentLineItemDiscountText = value
            OnPropertyChanged(NameOf(CurrentLineItemDiscountText))
        End Set
    End Property

    Public Property LineItemDiscountAmountText As String
        Get
            Return _LineItemDiscountAmountText
        End Get
        Set(ByVal value As String)
            If String.Equals(_LineItemDiscountAmountText, value) Then Return
            _LineItemDiscountAmountText = value
            OnPropertyChanged(NameOf(LineItemDiscountAmountText))
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including 0 and negatives, because the setter only checks equality
    ''' with the stored number. Assigning 7 when 7 is stored raises nothing; assigning 8 stores 8
    ''' and notifies once.
    ''' </summary>
    Public Property TabletID As Integer
        Get
            Return _TabletID
        End Get
        Set(ByVal value As Integer)
            If _TabletID = value Then Return
            _TabletID = value
            OnPropertyChanged(NameOf(TabletID))
        End Set
    End Property

    ''' <summary>
    ''' GratuityAmountText is stored as text and is not tied to FixedGratuityAmount1 through
    ''' FixedGratuityAmount4. Changing one does not change or notify the others.
    ''' </summary>
    Public Property GratuityAmountText As String
        Get
            Return _GratuityAmountText
        End Get
        Set(ByVal value As String)
            If String.Equals(_GratuityAmountText, value) Then Return
            _GratuityAmountText = value
            OnPropertyChanged(NameOf(GratuityAmountText))
        End Set
    End Property


    ''' <summary>
    ''' The button-enabled flags below are independent of each other. When an update sets several of
    ''' them, each one whose value actually changes raises its own notification. For example,
    ''' setting Discount, Submit and Cash to True while Submit is already True raises two
    ''' notifications, for Discount and Cash.
    ''' </summary>
    Public Property DiscountButtonEnabled As Boolean
        Get
            Return _DiscountButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _DiscountButtonEnabled = value Then Return
            _DiscountButtonEnabled = value
            OnPropertyChanged(NameOf(DiscountButtonEnabled))
        End Set
    End Property

    Public Property SubmitButtonEnabled As Boolean
        Get
            Return _SubmitButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _SubmitButtonEnabled = value Then Return
            _SubmitButtonEnabled = value
            OnPropertyChanged(NameOf(SubmitButtonEnabled))
        End Set
    End Property

    Public Property TimeButtonEnabled As Boolean
        Get
            Return _TimeButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _TimeButtonEnabled = value Then Return
            _TimeButtonEnabled = value
            OnPropertyChanged(NameOf(TimeButtonEnabled))
        End Set
    End Property

    Public Property HoldAllButtonEnabled As Boolean
        Get
            Return _HoldAllButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _HoldAllButtonEnabled = value Then Return
            _HoldAllButtonEnabled = value
            OnPropertyChanged(NameOf(HoldAllButtonEnabled))
        End Set
    End Property

    Public Property CashButtonEnabled As Boolean
        Get
            Return _CashButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _CashButtonEnabled = value Then Return
            _CashButtonEnabled = value
            OnPropertyChanged(NameOf(CashButtonEnabled))
        End Set
    End Property

    Public Property CreditButtonEnabled As Boolean
        Get
            Return _CreditButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _CreditButtonEnabled = value Then Return
            _CreditButtonEnabled = value
            OnPropertyChanged(NameOf(CreditButtonEnabled))
        End Set
    End Property

    Public Property SettleButtonEnabled As Boolean
        Get
            Return _SettleButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _SettleButtonEnabled = value Then Return
            _SettleButtonEnabled = value
            OnPropertyChanged(NameOf(SettleButtonEnabled))
        End Set
    End Property

    Public Property CompOrderButtonEnabled As Boolean
        Get
            Return _CompOrderButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _CompOrderButtonEnabled = value Then Return
            _CompOrderButtonEnabled = value
            OnPropertyChanged(NameOf(CompOrderButtonEnabled))
        End Set
    End Property

    Public Property RemoveItemButtonEnabled As Boolean
        Get
            Return _RemoveItemButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _RemoveItemButtonEnabled = value Then Return
            _RemoveItemButtonEnabled = value
            OnPropertyChanged(NameOf(RemoveItemButtonEnabled))
        End Set
    End Property

    Public Property SelectedBarRecipe As BarRecipe
        Get
            Return _SelectedBarRecipe
        End Get
        Set(ByVal value As BarRecipe)
            ' Object.Equals is true when both values are Nothing or are the same reference.
            ' Otherwise it calls the stored BarRecipe's own Equals. If BarRecipe overrides Equals,
            ' a distinct instance that compares equal is not stored: the field keeps the old
            ' object and no notification is raised.
            If Equals(_SelectedBarRecipe, value) Then Return
            ' The field keeps the reference that was passed in. Changing members of that BarRecipe
            ' later does not go through this setter, so no SelectedBarRecipe notification is
            ' raised for such changes.
            _SelectedBarRecipe = value
            ' Assigning Nothing over a stored recipe passes the Equals check, since only one side
            ' is Nothing. The field is cleared and a notification is raised, so handlers that read
            ' SelectedBarRecipe at that point get Nothing.
            OnPropertyChanged(NameOf(SelectedBarRecipe))
        End Set
    End Property

    ''' <summary>
    ''' SelectedBarRecipeCategoryId is kept apart from SelectedBarRecipe, and setting either one
    ''' leaves the other unchanged. The stored id and the stored recipe can therefore disagree until
    ''' a caller sets both.
    ''' </summary>
    Public Property SelectedBarRecipeCategoryId As Integer
        Get
            Return _SelectedBarRecipeCategoryId
        End Get
        Set(ByVal value As Integer)
            If _SelectedBarRecipeCategoryId = value Then Return
            _SelectedBarRecipeCategoryId = value
            OnPropertyChanged(NameOf(SelectedBarRecipeCategoryId))
        End Set
    End Property

    ''' <summary>
    ''' The three pole display strings are set and notified separately. Setting Top and then Bottom
    ''' raises two notifications, and a listener that reacts to the first one reads the new top line
    ''' beside the old bottom line.
    ''' </summary>
    Public Property PoleDisplayMessageTop As String
        Get
            Return _PoleDisplayMessageTop
        End Get
        Set(ByVal value As String)
            If String.Equals(_PoleDisplayMessageTop, value) Then Return
            _PoleDisplayMessageTop = value
            OnPropertyChanged(NameOf(PoleDisplayMessageTop))
        End Set
    End Property

    Public Property PoleDisplayMessageBottom As String
        Get
            Return _PoleDisplayMessageBottom
        End Get
        Set(ByVal value As String)
            If String.Equals(_PoleDisplayMessageBottom, value) Then Return
            _PoleDisplayMessageBottom = value
            OnPropertyChanged(NameOf(PoleDisplayMessageBottom))
        End Set
    End Property

    Public Property PoleDisplayDefaultText As String
        Get
            Return _PoleDisplayDefaultText
        End Get
        Set(ByVal value As String)
            If String.Equals(_PoleDisplayDefaultText, value) Then Return
            _PoleDisplayDefaultText = value
            OnPropertyChanged(NameOf(PoleDisplayDefaultText))
        End Set
    End Property

    ''' <summary>
    ''' Row and column counts are stored without any bounds check, so 0 or a negative number is
    ''' accepted and notified like any other value. No count is derived from another here.
    ''' </summary>
    Public Property ModifierGroupsVisibleRows As Integer
        Get
            Return _ModifierGroupsVisibleRows
        End Get
        Set(ByVal value As Integer)
            If _ModifierGroupsVisibleRows = value Then Return
            _ModifierGroupsVisibleRows = value
            OnPropertyChanged(NameOf(ModifierGroupsVisibleRows))
        End Set
    End Property

    Public Property MenuCategoriesVisibleRows As Integer
        Get
            Return _MenuCategoriesVisibleRows
        End Get
        Set(ByVal value As Integer)
            If _MenuCategoriesVisibleRows = value Then Return
            _MenuCategoriesVisibleRows = value
            OnPropertyChanged(NameOf(MenuCategoriesVisibleRows))
        End Set
    End Property

    ''' <summary>
    ''' Columns and rows change through separate setters. Going from 4 rows by 3 columns to 5 by 4
    ''' with rows set first passes through 5 by 3, and a listener handling the first notification
    ''' sees that mixed layout.
    ''' </summary>
    Public Property MenuCategoriesVisibleColumns As Integer
        Get
            Return _MenuCategoriesVisibleColumns
        End Get
        Set(ByVal value As Integer)
            If _MenuCategoriesVisibleColumns = value Then Return
            _MenuCategoriesVisibleColumns = value
            OnPropertyChanged(NameOf(MenuCategoriesVisibleColumns))
        End Set
    End Property

    Public Property MenuItemsVisibleRows As Integer
        Get
            Return _MenuItemsVisibleRows
        End Get
        Set(ByVal value As Integer)
            If _MenuItemsVisibleRows = value Then Return
            _MenuItemsVisibleRows = value
            OnPropertyChanged(NameOf(MenuItemsVisibleRows))
        End Set
    End Property

    Public Property MenuItemsVisibleColumns As Integer
        Get
            Return _MenuItemsVisibleColumns
        End Get
        Set(ByVal value As Integer)
            If _MenuItemsVisibleColumns = value Then Return
            _MenuItemsVisibleColumns = value
            OnPropertyChanged(NameOf(MenuItemsVisibleColumns))
        End Set
    End Property

    Public Property LoyaltyButtonEnabled As Boolean
        Get
            Return _LoyaltyButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _LoyaltyButtonEnabled = value Then Return
            _LoyaltyButtonEnabled = value
            OnPropertyChanged(NameOf(LoyaltyButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' The string is compared ordinally, so a value that differs from the stored one only in letter
    ''' case, such as "Red" after "red", is treated as new. It replaces the field and raises a
    ''' notification.
    ''' </summary>
    Public Property LoyaltyCardForeground As String
        Get
            Return _LoyaltyCardForeground
        End Get
        Set(ByVal value As String)
            If String.Equals(_LoyaltyCardForeground, value) Then Return
            _LoyaltyCardForeground = value
            OnPropertyChanged(NameOf(LoyaltyCardForeground))
        End Set
    End Property

    Public Property LoyaltyCardText As String
        Get
            Return _LoyaltyCardText
        End Get
        Set(ByVal value As String)
            If String.Equals(_LoyaltyCardText, value) Then Return
            _LoyaltyCardText = value
            OnPropertyChanged(NameOf(LoyaltyCardText))
        End Set
    End Property

    Public Property RewardsCardText As String
        Get
            Return _RewardsCardText
        End Get
        Set(ByVal value As String)
            If String.Equals(_RewardsCardText, value) Then Return
            _RewardsCardText = value
            OnPropertyChanged(NameOf(RewardsCardText))
        End Set
    End Property

    ''' <summary>
    ''' RewardsCardErrorVisible and RewardsCardNotFoundVisible are separate flags. Setting one to
    ''' True does not clear the other, so both can be True at once unless callers reset them.
    ''' </summary>
    Public Property RewardsCardErrorVisible As Boolean
        Get
            Return _RewardsCardErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsCardErrorVisible = value Then Return
            _RewardsCardErrorVisible = value
            OnPropertyChanged(NameOf(RewardsCardErrorVisible))
        End Set
    End Property

    Public Property RewardsCardNotFoundVisible As Boolean
        Get
            Return _RewardsCardNotFoundVisible
        End Get
        Set(ByVal value As Boolean)
            If _RewardsCardNotFoundVisible = value Then Return
            _RewardsCardNotFoundVisible = value
            OnPropertyChanged(NameOf(RewardsCardNotFoundVisible))
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any value of the enum's underlying type, including a cast number that has
    ''' no named member, because nothing here checks the value against the defined members.
    ''' </summary>
    Public Property EditButtonItemType As Enums.eItemTypeId
        Get
            Return _EditButtonItemType
        End Get
        Set(ByVal value As Enums.eItemTypeId)
            ' Enum values are compared by their underlying number, so two member names that share
            ' one value count as equal and raise no notification.
            If _EditButtonItemType = value Then Return
            _EditButtonItemType = value
            OnPropertyChanged(NameOf(EditButtonItemType))
        End Set
    End Property

    ''' <summary>
    ''' EditButtonItemId is separate from EditButtonItemType, so changing both raises two
    ''' notifications. Between them, the pair holds the new value of one and the old value of the
    ''' other.
    ''' </summary>
    Public Property EditButtonItemId As Integer
        Get
            Return _EditButtonItemId
        End Get
        Set(ByVal value As Integer)
            If _EditButtonItemId = value Then Return
            _EditButtonItemId = value
            OnPropertyChanged(NameOf(EditButtonItemId))
        End Set
    End Property

    ''' <summary>
    ''' The deduct and add flags are independent. Disabling the deduct buttons leaves the add
    ''' buttons' flag as it was, and the reverse.
    ''' </summary>
    Public Property QuantityDeductButtonsEnabled As Boolean
        Get
            Return _QuantityDeductButtonsEnabled
        End Get
        Set(ByVal value As Boolean)
            If _QuantityDeductButtonsEnabled = value Then Return
            _QuantityDeductButtonsEnabled = value
            OnPropertyChanged(NameOf(QuantityDeductButtonsEnabled))
        End Set
    End Property

    Public Property QuantityAddButtonsEnabled As Boolean
        Get
            Return _QuantityAddButtonsEnabled
        End Get
        Set(ByVal value As Boolean)
            If _QuantityAddButtonsEnabled = value Then Return
            _QuantityAddButtonsEnabled = value
            OnPropertyChanged(NameOf(QuantityAddButtonsEnabled))
        End Set
    End Property

    Public Property BulkItemSelected As RegularMenu
        Get
            Return _BulkItemSelected
        End Get
        Set(ByVal value As RegularMenu)
            ' Same rule as SelectedBarRecipe: Object.Equals falls back to the stored RegularMenu's
            ' Equals. An equal but distinct instance leaves the old object in place.
            If Equals(_BulkItemSelected, value) Then Return
            _BulkItemSelected = value
            ' Assigning Nothing over a stored item passes the Equals check because only one side
            ' is Nothing, so the field is cleared and a notification is raised.
            OnPropertyChanged(NameOf(BulkItemSelected))
        End Set
    End Property

    Public Property FixedGratuityAmount1 As Double
        Get
            Return _FixedGratuityAmount1
        End Get
        Set(ByVal value As Double)
            ' Doubles are compared with "=". NaN never equals itself, so assigning NaN again
            ' always raises a notification. 0.0 and -0.0 compare equal, so switching between them
            ' keeps the old field value and raises nothing.
            If _FixedGratuityAmount1 = value Then Return
            _FixedGratuityAmount1 = value
            OnPropertyChanged(NameOf(FixedGratuityAmount1))
        End Set
    End Property

    ''' <summary>
    ''' The comparison is exact. 0.1 + 0.2 gives 0.30000000000000004 as a Double, so it differs from
    ''' a stored 0.3, replaces it and raises a notification, although both round to 0.30 at two
    ''' decimals.
    ''' </summary>
    Public Property FixedGratuityAmount2 As Double
        Get
            Return _FixedGratuityAmount2
        End Get
        Set(ByVal value As Double)
            If _FixedGratuityAmount2 = value Then Return
            _FixedGratuityAmount2 = value
            OnPropertyChanged(NameOf(FixedGratuityAmount2))
        End Set
    End Property

    Public Property FixedGratuityAmount3 As Double
        Get
            Return _FixedGratuityAmount3
        End Get
        Set(ByVal value As Double)
            If _FixedGratuityAmount3 = value Then Return
            _FixedGratuityAmount3 = value
            OnPropertyChanged(NameOf(FixedGratuityAmount3))
        End Set
    End Property

    Public Property FixedGratuityAmount4 As Double
        Get
            Return _FixedGratuityAmount4
        End Get
        Set(ByVal value As Double)
            If _FixedGratuityAmount4 = value Then Return
            _FixedGratuityAmount4 = value
            OnPropertyChanged(NameOf(FixedGratuityAmount4))
        End Set
    End Property

    ''' <summary>
    ''' BDGuestCheckColumn and BDGuestCheckColumnSpan take any Integer without range checks and
    ''' notify separately. Moving from column 1 span 2 to column 2 span 1 with the column set first
    ''' passes through column 2 span 2.
    ''' </summary>
    Public Property BDGuestCheckColumn As Integer
        Get
            Return _BDGuestCheckColumn
        End Get
        Set(ByVal value As Integer)
            If _BDGuestCheckColumn = value Then Return
            _BDGuestCheckColumn = value
            OnPropertyChanged(NameOf(BDGuestCheckColumn))
        End Set
    End Property

    Public Property BDGuestCheckColumnSpan As Integer
        Get
            Return _BDGuestCheckColumnSpan
        End Get
        Set(ByVal value As Integer)
            If _BDGuestCheckColumnSpan = value Then Return
            _BDGuestCheckColumnSpan = value
            OnPropertyChanged(NameOf(BDGuestCheckColumnSpan))
        End Set
    End Property

    Public Property SplitByItem2OrderInfo As Ticket
        Get
            Return _SplitByItem2OrderInfo
        End Get
        Set(ByVal value As Ticket)
            ' Object.Equals falls back to the stored Ticket's Equals. When that reports equal, the
            ' new reference is dropped and the old Ticket stays.
            If Equals(_SplitByItem2OrderInfo, value) Then Return
            _SplitByItem2OrderInfo = value
            OnPropertyChanged(NameOf(SplitByItem2OrderInfo))
        End Set
    End Property

    ''' <summary>
    ''' Each SplitByItem property holds its own reference. Assigning one Ticket to two of them
    ''' stores it in both, so a later change to that Ticket's members is seen through both
    ''' properties but raises a notification on neither.
    ''' </summary>
    Public Property SplitByItem3OrderInfo As Ticket
        Get
            Return _SplitByItem3OrderInfo
        End Get
        Set(ByVal value As Ticket)
            If Equals(_SplitByItem3OrderInfo, value) Then Return
            _SplitByItem3OrderInfo = value
            OnPropertyChanged(NameOf(SplitByItem3OrderInfo))
        End Set
    End Property

    Public Property SplitByItem4OrderInfo As Ticket
        Get
            Return _SplitByItem4OrderInfo
        End Get
        Set(ByVal value As Ticket)
            If Equals(_SplitByItem4OrderInfo, value) Then Return
            _SplitByItem4OrderInfo = value
            OnPropertyChanged(NameOf(SplitByItem4OrderInfo))
        End Set
    End Property

    Public Property SplitByItem5OrderInfo As Ticket
        Get
            Return _SplitByItem5OrderInfo
        End Get
        Set(ByVal value As Ticket)
            If Equals(_SplitByItem5OrderInfo, value) Then Return
            _SplitByItem5OrderInfo = value
            OnPropertyChanged(NameOf(SplitByItem5OrderInfo))
        End Set
    End Property

    ''' <summary>
    ''' The field starts False, so the flag reads False until something assigns True.
    ''' </summary>
    Public Property SplitByGuestEnabled As Boolean
        Get
            Return _SplitByGuestEnabled
        End Get
        Set(ByVal value As Boolean)
            If _SplitByGuestEnabled = value Then Return
            _SplitByGuestEnabled = value
            OnPropertyChanged(NameOf(SplitByGuestEnabled))
        End Set
    End Property

    Public Property BarOpenTabsEnabled As Boolean
        Get
            Return _BarOpenTabsEnabled
        End Get
        Set(ByVal value As Boolean)
            If _BarOpenTabsEnabled = value Then Return
            _BarOpenTabsEnabled = value
            OnPropertyChanged(NameOf(BarOpenTabsEnabled))
        End Set
    End Property

    Public Property GuestCountChangeText As String
        Get
            Return _GuestCountChangeText
        End Get
        Set(ByVal value As String)
            If String.Equals(_GuestCountChangeText, value) Then Return
            _GuestCountChangeText = value
            OnPropertyChanged(NameOf(GuestCountChangeText))
        End Set
    End Property

    ''' <summary>
    ''' Storing the id already held, for example 1042 after 1042, raises no notification, so a
    ''' listener watching this property sees nothing when the same id is assigned twice. Only a
    ''' different id, including 0 after 1042, notifies.
    ''' </summary>
    Public Property LastOrderIdSubmitted As Integer
        Get
            Return _LastOrderIdSubmitted
        End Get
        Set(ByVal value As Integer)
            If _LastOrderIdSubmitted = value Then Return
            _LastOrderIdSubmitted = value
            OnPropertyChanged(NameOf(LastOrderIdSubmitted))
        End Set
    End Property

    Public Property BarStartTabButtonEnabled As Boolean
        Get
            Return _BarStartTabButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _BarStartTabButtonEnabled = value Then Return
            _BarStartTabButtonEnabled = value
            OnPropertyChanged(NameOf(BarStartTabButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' TerminalLocatedAtBar is not linked here to BarStartTabButtonEnabled or BarOpenTabsEnabled,
    ''' and setting it changes neither flag.
    ''' </summary>
    Public Property TerminalLocatedAtBar As Boolean
        Get
            Return _TerminalLocatedAtBar
        End Get
        Set(ByVal value As Boolean)
            If _TerminalLocatedAtBar = value Then Return
            _TerminalLocatedAtBar = value
            OnPropertyChanged(NameOf(TerminalLocatedAtBar))
        End Set
    End Property

    Public Property BarModifierZoomHeaderText As String
        Get
            Return _BarModifierZoomHeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_BarModifierZoomHeaderText, value) Then Return
            _BarModifierZoomHeaderText = value
            OnPropertyChanged(NameOf(BarModifierZoomHeaderText))
        End Set
    End Property

    ''' <summary>
    ''' PrintReceiptButtonPathFill and PrintReceiptButtonText are separate strings, so updating both
    ''' raises two notifications. Between them, a listener can see the new fill with the old text.
    ''' </summary>
    Public Property PrintReceiptButtonPathFill As String
        Get
            Return _PrintReceiptButtonPathFill
        End Get
        Set(ByVal value As String)
            If String.Equals(_PrintReceiptButtonPathFill, value) Then Return
            _PrintReceiptButtonPathFill = value
            OnPropertyChanged(NameOf(PrintReceiptButtonPathFill))
        End Set
    End Property

    Public Property PrintReceiptButtonText As String
        Get
            Return _PrintReceiptButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_PrintReceiptButtonText, value) Then Return
            _PrintReceiptButtonText = value
            OnPropertyChanged(NameOf(PrintReceiptButtonText))
        End Set
    End Property

    Public Property TransferButtonEnabled As Boolean
        Get
            Return _TransferButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _TransferButtonEnabled = value Then Return
            _TransferButtonEnabled = value
            OnPropertyChanged(NameOf(TransferButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' The index is not checked against any list, so -1 or a number past the end is stored and
    ''' notified as given. Moving from 3 to -1 raises one notification.
    ''' </summary>
    Public Property GuestCheckSelectedItemIndex As Integer
        Get
            Return _GuestCheckSelectedItemIndex
        End Get
        Set(ByVal value As Integer)
            If _GuestCheckSelectedItemIndex = value Then Return
            _GuestCheckSelectedItemIndex = value
            OnPropertyChanged(NameOf(GuestCheckSelectedItemIndex))
        End Set
    End Property

    ''' <summary>
    ''' Clearing the error by assigning "" after Nothing, or Nothing after "", counts as a change
    ''' and raises a notification, even though both show no text.
    ''' </summary>
    Public Property DiscountErrorDescription As String
        Get
            Return _DiscountErrorDescription
        End Get
        Set(ByVal value As String)
            If String.Equals(_DiscountErrorDescription, value) Then Return
            _DiscountErrorDescription = value
            OnPropertyChanged(NameOf(DiscountErrorDescription))
        End Set
    End Property

    ''' <summary>
    ''' DiscountAmountText is independent of DiscountErrorDescription, so setting an amount does not
    ''' clear a stored error description.
    ''' </summary>
    Public Property DiscountAmountText As String
        Get
            Return _DiscountAmountText
        End Get
        Set(ByVal value As String)
            If String.Equals(_DiscountAmountText, value) Then Return
            _DiscountAmountText = value
            OnPropertyChanged(NameOf(DiscountAmountText))
        End Set
    End Property


#End Region

End Class
End Namespace
