' Holds the private state of OrderEntryViewModel, a BaseViewModel subclass: command slots, cached
' menu and setting values, layout numbers, and many Boolean and String flags. Only fields are
' declared, so each one starts at its type's default value until other members of the class assign
' it: Nothing for objects and strings, 0 for numbers and enums, and False for Booleans.
' Collections come in three kinds with different rules. ObservableCollection raises change events
' that bound views follow, ConcurrentQueue accepts calls from several threads without a lock, and
' List offers neither. Commands are kept either as the ICommand interface or as concrete
' CommunityToolkit types that expose more members.
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.ComponentModel
Imports LormeTia
Imports Xamarin.Forms
Imports Syncfusion.XForms.PopupLayout
Imports Xamarin.Essentials
Imports PosExtensionsStandard
Imports System.Threading
Imports System.Drawing
Imports NormeVia.ViewModels.Base
Imports System.Net.Mail
Imports IxdeRia
Imports IxdeRia.Unmapped
Imports System.Collections.Concurrent
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Commands Declarations"
#Region "XLogoutCommands"
    ''' <summary>
    ''' A field typed as the ICommand interface accepts any command implementation, but code holding
    ''' it can only call Execute and CanExecute; raising CanExecuteChanged needs the concrete type.
    ''' </summary>
    Private _XLogoutButtonCommand As ICommand
    Private _XLogoutConfirmationCommand As ICommand
#End Region
#Region "GuestCheck"
    ''' <summary>
    ''' ObservableCollection raises CollectionChanged when items are added, removed, moved or
    ''' cleared, so a bound list follows in-place edits; assigning a new collection to the field
    ''' raises nothing by itself.
    ''' </summary>
    Private _SimpleGuestCheck As ObservableCollection(Of SimpleGuestCheckInfo)
    ''' <summary>
    ''' Nothing until assigned, so code reading its members first must test for Nothing or it throws
    ''' NullReferenceException.
    ''' </summary>
    Private _SelectedSimpleGuestCheckInfo As SimpleGuestCheckInfo
#End Region
#Region "SubmitOrderCommands"
    ''' <summary>
    ''' Typed Xamarin.Forms command: the binding's CommandParameter is handed to the action typed as
    ''' SfPopupLayout, so the parameter has to be a popup layout.
    ''' </summary>
    Private _SubmitConfirmationCommand As Command(Of SfPopupLayout)
    Private _SubmitConfirmationOKCommand As ICommand

#End Region
#Region "CreditCardCommands"
    ''' <summary>
    ''' IAsyncRelayCommand exposes ExecuteAsync, IsRunning and ExecutionTask, so callers can await a
    ''' run or watch whether one is in progress; whether a second press is blocked while running
    ''' depends on how the instance is built.
    ''' </summary>
    Private _SubmitButtonCommand As IAsyncRelayCommand
    Private _ManualCreditTransactionProcessCommand As ICommand
    Private _ManualCreditCardTypeCommand As ICommand
#End Region
    Private _UpdateCustomerNameCommand As ICommand
    Private _RewardsCardNumberPadCancelCommand As ICommand
    Private _RewardsQRCodeScanCancelCommand As ICommand
    Private _ScaleButtonCommand As ICommand
    Private _TimeBasedClockUpdateTimeCommand As ICommand
    Private _RefundReasonCommand As ICommand
    Private _SearchResultSelectedCommand As ICommand
    Private _DiscountRemoveCommand As ICommand
    Private _LoyaltyCardNumberPadButtonCommand As ICommand
    Private _RewardsNumberPadButtonCommand As ICommand
    Private _PriceChangeNumberPadButtonCommand As ICommand
    Private _DiscountNumberPadButtonCommand As ICommand
    Private _DiscountAddCommand As ICommand
    Private _LineItemDiscountCommand As ICommand
    Private _TabletReceiptPrinterChangeCommand As ICommand
    Private _SetTabletIdCommand As ICommand
    Private _GratuityNumberPadButtonCommand As ICommand
    Private _ChangeOrderTypeCommand As ICommand
    Private _BarRecipeSelectedCommand As ICommand
    Private _BarRecipeCategorySelectedCommand As ICommand
    Private _EditButtonBarItemCommand As ICommand
    Private _EditButtonBarModifierCommand As ICommand
    Private _EditButtonBarModifierLevelCommand As ICommand
    Private _EditButtonRegularItemCommand As ICommand
    Private _EditButtonRegularModifierCommand As ICommand
    Private _EditButtonRegularModifierLevelCommand As ICommand
    Private _EditButtonRegularModifierGroupCommand As ICommand
    Private _EditButtonMenuCategoryCommand As ICommand
    Private _RetailSearchFilterButtonCommand As ICommand
    ''' <summary>
    ''' One field per ordered pair of different numbers from 1 to 5, twenty in all: 1To2 and 2To1
    ''' are separate commands, and no pair repeats a number, so there is no 3To3.
    ''' </summary>
    Private _SplitByItem1To2Command As ICommand
    Private _SplitByItem1To3Command As ICommand
    Private _SplitByItem1To4Command As ICommand
    Private _SplitByItem1To5Command As ICommand
    Private _SplitByItem2To1Command As ICommand
    Private _SplitByItem2To3Command As ICommand
    Private _SplitByItem2To4Command As ICommand
    Private _SplitByItem2To5Command As ICommand
    Private _SplitByItem3To1Command As ICommand
    Private _SplitByItem3To2Command As ICommand
    Private _SplitByItem3To4Command As ICommand
    Private _SplitByItem3To5Command As ICommand
    Private _SplitByItem4To1Command As ICommand
    Private _SplitByItem4To2Command As ICommand
    Private _SplitByItem4To3Command As ICommand
    Private _SplitByItem4To5Command As ICommand
    Private _SplitByItem5To1Command As ICommand
    Private _SplitByItem5To2Command As ICommand
    Private _SplitByItem5To3Command As ICommand
    Private _SplitByItem5To4Command As ICommand
    Private _TransferServerCommand As ICommand
    Private _ModifierLevelCommand As ICommand
    Private _RemovedItemReasonCommand As ICommand
    Private _ItemQtyCommand As ICommand
    Private _GuestCheckButtonCommand As ICommand
    ''' <summary>
    ''' Typed as RelayCommand rather than ICommand, so code can call NotifyCanExecuteChanged on it
    ''' directly to make bound buttons query CanExecute again.
    ''' </summary>
    Private _RecallButtonCommand As RelayCommand
    Private _MenuCategoriesCommand As ICommand
    Private _RegularMenuItemsCommand As ICommand
    Private _BarMenuItemsCommand As ICommand
    Private _ModifierButtonCommandNew As ICommand
    Private _BarPrepCommand As ICommand
    Private _BarModifiersCommand As ICommand
    Private _GuestCountChangeMobileCommand As ICommand
    Private _GuestCountChangeNumberPadButtonCommand As ICommand
    Private _CombineOrderButtonCommand As ICommand
    Private _TabletStartWithWindowsCommand As ICommand
    ''' <summary>
    ''' Also a concrete RelayCommand, as is _CombineSplitCancelCommand on the next line, giving
    ''' direct access to NotifyCanExecuteChanged without a cast.
    ''' </summary>
    Private _ShowModifiersCommand As RelayCommand
    Private _CombineSplitCancelCommand As RelayCommand
    Private _TabletSettleButtonVisibleCommand As ICommand
    Private _ChangeGuestNameCommand As ICommand
    ''' <summary>
    ''' Asynchronous command like _SubmitButtonCommand; its ExecutionTask stays set after a run, so
    ''' an exception from that run can be read from the task.
    ''' </summary>
    Private _XamarinCustomerSelectedCommand As IAsyncRelayCommand
    Private _XamarinCancelCommand As ICommand
    Private _XamarinConfirmationCommand As ICommand
    Private _XamarinCancelConfirmationCommand As ICommand

#End Region
#Region "Misc"
    Private _MiscItem As MiscItem
    ''' <summary>
    ''' Tax rates kept in an ObservableCollection, so adding or removing a rate updates a bound list
    ''' without replacing the collection.
    ''' </summary>
    Private _MiscTaxRates As ObservableCollection(Of Tax)

#End Region
#Region "Scale"

    ''' <summary>
    ''' Integer id that starts at 0, so 0 is what code sees before any item has been stored here.
    ''' </summary>
    Private _selectedItemByWeightId As Integer
    ''' <summary>
    ''' Enum field; before assignment it holds the enum's zero value, whether or not a member is
    ''' declared with that value.
    ''' </summary>
    Private _weightMode As eWeightMode
    ''' <summary>
    ''' Double, so 0.1 plus 0.2 is held as 0.30000000000000004 rather than 0.3; an exact equality
    ''' test against a typed weight can fail where a rounded comparison would pass.
    ''' </summary>
    Private _weight As Double

    Private _manualWeight As String 'The displayed string buffer value used to capture the weight from the user when manual weight entry. But textbox is bound to this value.
    ''' <summary>
    ''' Nothing until assigned; Visual Basic's &amp; treats Nothing as an empty string, so joining
    ''' it to text does not throw, but calling a method on it does.
    ''' </summary>
    Private _UnitMeasure As String
    Private _ScaleNumberPadVisible As Boolean
    Private _ScaleNumberPadEnterButtonEnabled As Boolean
    Private _ScaleWeightErrorVisible As Boolean
    Private _ScaleAddItemEnabled As Boolean 'This is how the add item button gets enabled
    Private _ScaleManualAddItemEnabled As Boolean
    ''' <summary>
    ''' Log buffer as a String; Nothing &amp; "line" gives "line", so appending works before the
    ''' first assignment, while reading .Length on Nothing throws.
    ''' </summary>
    Private _ScaleSerialPortLog As String
    Private _ScaleSettingsVisible As Boolean
    Private _ScaleEnabled As Boolean
    'Tablet settings for scale
    Private _ScaleSettingsInfo As ScaleSettingsInfo
    'Live Weight
    Private _LiveWeight As String

    Private _LiveWeightText As String 'This stores the actual text used to the screen
#End Region
    ''' <summary>
    ''' ConcurrentQueue keeps results in arrival order and allows concurrent Enqueue and TryDequeue;
    ''' enumerating it walks a snapshot, so items added during a loop are not seen, and it raises no
    ''' CollectionChanged event.
    ''' </summary>
    Private _CustomerSearchResults As ConcurrentQueue(Of CustomerSearchResult)
    Private _customerSearchQuery As String

    ' A flag used to send down quantity in stock on menu item buttons (Android Mobile)
    Dim displayQuantityInStockOnMenuItemButtons As Boolean
    Private _SearchMenuTypeButtonVisible As Boolean
    Private _SearchButtonVisible As Boolean
    Private _QuantityFractionsVisible As Boolean
    Private _PaymentButtonsBottomVisible As Boolean
    Private _BarPrepVisible As Boolean
    Private _RefundButtonVisible As Boolean

    Private _SubmitOrderInProgress As Boolean
    Private _AddRegularMenuItemInProgress As Boolean
    Private _DisplayPriceOnMenuItemButtons As Boolean

    'Guest Info
    Private _CurrentGuestFilter As Boolean

    Private _IsValidCorrection As Boolean
    Private _DisplayPriceRuleMessage As Boolean

    'Variables for storing menu items
    Private _MenuCategories As List(Of MenuCategory)
    ''' <summary>
    ''' Plain List, unlike the ConcurrentQueue and ObservableCollection fields: it is not safe for
    ''' writes from several threads and raises no change events.
    ''' </summary>
    Private _RegularMenuItems As List(Of RegularMenu)
    Private regularMenuSpecials As List(Of RegularMenuSpecial)
    Private modifierGroups As List(Of OptionalGroup)
    Private modifiers As List(Of _Optional)
    Private modifierLevels As List(Of OptionalLevel)
    Private modifierMap As List(Of MenuOptionalAssignment)
    Private combos As List(Of Combo)
    Private barMenuItems As List(Of BarMenu)
    Private barPrepItems As List(Of BarPrep)
    Private barModifiers As List(Of BarOptional)
    Private barMenuSpecials As List(Of BarMenuSpecial)
    Private _BarRecipes As List(Of BarRecipe)
    Private priceByWeightList As List(Of PriceByWeightList)

    Private _MenuItemCounters As List(Of MenuItemCounter)
    Private retailItemsAll As List(Of RegularMenu)
    ''' <summary>
    ''' Same element type as _MenuCategories but a ConcurrentQueue, so one thread can enqueue while
    ''' another enumerates a snapshot.
    ''' </summary>
    Private _MenuCategoriesVisible As ConcurrentQueue(Of MenuCategory)
    Private _TabletIDList As List(Of DescriptionIntegerValuePair)
    Private _SearchResults As List(Of DescriptionIntegerValuePair)
    Private _SelectedBarRecipes As List(Of BarRecipe)
    Private _BarRecipeCategories As List(Of BarRecipeCategory)

    'Used for split by item
    Private _CombineOrdersList As List(Of Ticket)
    Private _UsersListTransfer As List(Of User)

    'Storing BarModifiers means we have to store a reference
    Private _BarModifiersSelected As ConcurrentQueue(Of BarOptional)
    ''' <summary>
    ''' ConcurrentQueue; TryDequeue returns False instead of throwing when the queue is empty, so an
    ''' empty queue is a normal case, not an error.
    ''' </summary>
    Private _BarPrepSelected As ConcurrentQueue(Of BarPrep)

    ' For discount screen
    Private _DiscountsAllList As ObservableCollection(Of Discount)
    Private _DiscountsCurrentList As ObservableCollection(Of Discount)

    ''' <summary>
    ''' ConcurrentQueue of RegularMenu beside a List of the same type on the next line; the two
    ''' differ in thread safety, and neither raises change events.
    ''' </summary>
    Private _RetailSearchResultsList As ConcurrentQueue(Of RegularMenu)
    Private retailFavoritesList As List(Of RegularMenu)

    'This variable is used for regular menu items 
    'What we need is the menuitems ModifierGroup item assignments to correctly format and process the modifiers when an item is in the editor.
    Private _RegularMenuItemModifierGroupsSelected As List(Of ModifierGroupsSelected)
    Private _BarMenuSelected As ConcurrentQueue(Of BarMenu)
    Private _RegularMenuSelected As ConcurrentQueue(Of RegularMenu)

    Private _MiscPrepPrinters As List(Of PrepPrinter)

#Region "GuestChecks"

    ''' <summary>
    ''' Five separate GuestCheck collections, the first unnumbered and the rest numbered 2 to 5;
    ''' each raises its own change events, so a view bound to one does not see edits to another.
    ''' </summary>
    Private _GuestCheckList As ObservableCollection(Of GuestCheck)
    Private _GuestCheckList2 As ObservableCollection(Of GuestCheck)
    Private _GuestCheckList3 As ObservableCollection(Of GuestCheck)
    Private _GuestCheckList4 As ObservableCollection(Of GuestCheck)
    Private _GuestCheckList5 As ObservableCollection(Of GuestCheck)
    ''' <summary>
    ''' Integer widths start at 0, so a column sized from one of these before it is set has no
    ''' width.
    ''' </summary>
    Private _Column0Width As Integer
    Private _Column1Width As Integer
    Private _Column2Width As Integer
    Private _GuestCheckColumnWidth As Integer
    Private _MenuCategoriesColumnWidth As Integer
    Private _MenuItemsColumnWidth As Integer

#End Region

    'Stop Timer
    Private _StopTimerButtonVisible As Boolean
    Private _StopTimerConfirmationVisible As Boolean
    ''' <summary>
    ''' Date is a value type, so before assignment it holds Date's default value, not a null;
    ''' comparing it with Nothing is True only while it still has that default, and subtracting it
    ''' from Now then gives a very large span.
    ''' </summary>
    Private _TimeBasedOrderItemStart As Date
    Private _StopTimerTimeElapsed As String

    'Verify Retail Inventory
    Private _RetailInventoryVerificationInfo As VerifyRetailInventoryResult

    'Modifier Headers
    Private _ModifierHeadersGridRows As Integer
    ''' <summary>
    ''' Integer row and column counts, both 0 until assigned.
    ''' </summary>
    Private _ModifierHeadersGridColumns As Integer
    Private _ModifierGroupSelectedCommand As ICommand
    ''' <summary>
    ''' Header, levels and items each live in their own ObservableCollection and raise change events
    ''' independently of one another.
    ''' </summary>
    Private _ModifierGroupHeaders As ObservableCollection(Of OptionalGroup)
    Private _SelectedModifierGroup As OptionalGroup
    Private _SelectedModifierLevels As ObservableCollection(Of OptionalLevel)
    Private _SelectedModifiers As ObservableCollection(Of _Optional)

    Private _printReceiptButtonValue As Boolean
    ''' <summary>
    ''' Integer method code, 0 until assigned; _DiscountOneTimeMethod and
    ''' _ChangeQuantityLineItemDiscountType are Integers too rather than enums, so the compiler does
    ''' not restrict them to named values.
    ''' </summary>
    Private _lineItemDiscountMethod As Integer

    Private _SplitByGuestConfirmCommand As ICommand
    Private _RewardsLookupMethodCommand As ICommand
    Private _MiscTaxRateCommand As ICommand
    Private _MiscPrepPrinterCommand As ICommand

    Private fractionalPercentageDiscounts As Boolean
    Private androidAlwaysShowBarMenuModifiers As Boolean

    Private isSplitOrder As Boolean
    Private isCombineOrder As Boolean

    Private combineTicketItems As Boolean

    Private displayModifiersOnlyIfMandatory As Boolean

    Private lineItemDiscountsIncludeModifiers As Boolean

    ''' <summary>
    ''' Integer, so a maximum percentage can only be a whole number such as 15, never 12.5.
    ''' </summary>
    Private lineItemDiscountsMaximumPercentage As Integer

    Private poleDisplayEnabled As Boolean

    Private splitVoidReasonId As Integer

    Private discountOrderMinimumBasedOnSubtotalOnly As Boolean

    Private promptUserToSettleZeroTotalAmount As Boolean

    Private deductFixedDiscountFromVatTotal As Boolean

    Private itemNameLength As Integer

    Private bottleDepositText As String

    Private containerChargeText As String

    Private weightScaleUnit As String

    Private orderMenuItemsAlphabetically As Boolean

    Private discountIncludeDeliveryCharge As Boolean

    Private discountIncludeSurcharge As Boolean

    Private discountIncludeTax As Boolean

    Private surchargeDeductDiscounts As Boolean

    Private loyaltyCardBonusIncludeTax As Boolean

    Private loyaltyCardBonusIncludeGratuity As Boolean

    Private loyaltyCardBonusIncludeSurcharge As Boolean

    Private loyaltyCardBonusIncludeDelivery As Boolean

    Private loyaltyCardBonusDeductDiscount As Boolean

    Private menuCategoryTimersInUse As Boolean

    ''' <summary>
    ''' Double factor; rounding binary Doubles can land one step off on halves, since 2.675 is
    ''' stored slightly below its decimal form and Math.Round(2.675, 2) gives 2.67.
    ''' </summary>
    Private roundFactor As Double

    Private manualDiscountText As String

    Private retailSearchType As Enums.eRetailSearchType

    Private giftCardsNeverExpire As Boolean

    ' Bar tab limit
    Private menuItemButtonsLimit As Integer

    Private barTabLimitOverrideAllowed As Boolean

    ''' <summary>
    ''' The item is identified by an item type together with the Integer id on the next line, kept
    ''' as two fields rather than one object; _EditButtonItemType and _EditButtonItemId follow the
    ''' same pattern.
    ''' </summary>
    Private barTabLimitOverrideItemType As Enums.eItemTypeId
    Private barTabLimitOverrideItemId As Integer

    Private keepOriginalUserAfterRecall As Boolean

    Private displayOnlyClockedInServers As Boolean

#Region "Random Weight"
    ' Random weight
    Private randomWeightBarcodePrefix As Integer

    ''' <summary>
    ''' Integer like randomWeightBarcodePrefix above; neither keeps leading zeros, so a prefix
    ''' written 02 is held as 2.
    ''' </summary>
    Private randomWeightBarcodeFormat As Integer

    Private trimBarcodeTrailingCharacters As Boolean

    Private expandUPCEBarcodeToUPCA As Boolean

    Private trimBarcodeLeadingDigit As Boolean

    Private groupRetailItemsOnSingleTicketLine As Boolean

    Private verifyRetailInventory As Boolean
#End Region

#Region "Editor"

    Private _ItemEditorVisible As Boolean
    Private _EditorHeader As String

    'Properties to track if a regular menu is in the editor
    Private _RegularMenuItemEditorVisible As Boolean
    ''' <summary>
    ''' Nothing until an item is stored, so reading its members needs a Nothing check first.
    ''' </summary>
    Private _EditRegularMenuItem As RegularMenu

#End Region

#Region "MobileDevicePropertiesAndMethods"
    Private _RecallButtonEnabled As Boolean
    Private _changeQuantityModifiersEnabled As Boolean

    Private _AndroidButtonImageSize As Double

#End Region
#Region "GridParameters"
    ''' <summary>
    ''' Integer grid positions start at 0, which is the first column or row of a grid.
    ''' </summary>
    Private _GuestCheckColumn As Integer
    Private _MenuCategoriesColumn As Integer
    Private _MenuItemsColumn As Integer

#End Region

    ' Popup error descriptions
    Private _RewardsCardNumberPadText As String
    ''' <summary>
    ''' Title, description and visibility of one shared error popup are three separate fields, so
    ''' showing a new error means setting each of them, or the previous title or text remains.
    ''' </summary>
    Private _GenericErrorTitle As String
    Private _GenericErrorDescription As String
    Private _GenericErrorVisible As Boolean

    Private _DiscountOneTimeMethod As Integer
    Private _IsRefund As Boolean
    Private _ManualWeightText As String
    Private _RefundReturnToInventory As Boolean

    ' Misc popup
    Private _IsMiscModifier As Boolean

    'New Bar Tab
    Private _SearchQuery As String
    Private _SearchRegularMenuSelected As Boolean
    Private _SearchBarMenuSelected As Boolean

    Private _TabletStartWithWindows As Boolean

    ' Weight change
    Private _IsWeightChange As Boolean

    Private _LineItemDiscountNumberPadHeader As String
    Private _CurrentLineItemDiscountText As String
    Private _LineItemDiscountAmountText As String

    ' Set Tablet Id
    Private _TabletID As Integer

    ''' <summary>
    ''' Holds typed text rather than a number, so turning it back into an amount needs parsing that
    ''' can fail on empty or non-numeric input.
    ''' </summary>
    Private _GratuityAmountText As String

    'Button Enabled
    Private _DiscountButtonEnabled As Boolean
    Private _SubmitButtonEnabled As Boolean
    Private _TimeButtonEnabled As Boolean
    Private _HoldAllButtonEnabled As Boolean
    Private _CashButtonEnabled As Boolean
    Private _CreditButtonEnabled As Boolean
    Private _SettleButtonEnabled As Boolean
    Private _CompOrderButtonEnabled As Boolean
    Private _RemoveItemButtonEnabled As Boolean
    Private _SelectedBarRecipe As BarRecipe

    ''' <summary>
    ''' Integer id, 0 until a category id is stored.
    ''' </summary>
    Private _SelectedBarRecipeCategoryId As Integer

    ' Pole Display Information
    Private _PoleDisplayMessageTop As String
    Private _PoleDisplayMessageBottom As String
    Private _PoleDisplayDefaultText As String

    Private _ModifierGroupsVisibleRows As Integer

    Private _MenuCategoriesVisibleRows As Integer

    Private _MenuCategoriesVisibleColumns As Integer

    Private _MenuItemsVisibleRows As Integer

    Private _MenuItemsVisibleColumns As Integer

    Private _LoyaltyButtonEnabled As Boolean
    Private _LoyaltyCardForeground As String
    Private _LoyaltyCardText As String
    Private _RewardsCardText As String
    Private _RewardsCardErrorVisible As Boolean
    Private _RewardsCardNotFoundVisible As Boolean

    Private _EditButtonItemType As Enums.eItemTypeId
    Private _EditButtonItemId As Integer

    Private _QuantityDeductButtonsEnabled As Boolean
    Private _QuantityAddButtonsEnabled As Boolean

    Private _BulkItemSelected As RegularMenu

    ''' <summary>
    ''' Four fixed amounts as Double; like _weight, they hold most decimal fractions only
    ''' approximately, so sums of them can differ from the decimal result in the last digits.
    ''' </summary>
    Private _FixedGratuityAmount1 As Double
    Private _FixedGratuityAmount2 As Double
    Private _FixedGratuityAmount3 As Double
    Private _FixedGratuityAmount4 As Double


    ''' <summary>
    ''' Column and span as Integers; a Xamarin.Forms Grid requires a column span of at least 1, so
    ''' the default of 0 is not a usable span.
    ''' </summary>
    Private _BDGuestCheckColumn As Integer
    Private _BDGuestCheckColumnSpan As Integer

    ' For Split by Item
    Private _SplitByItem2OrderInfo As Ticket
    Private _SplitByItem3OrderInfo As Ticket
    Private _SplitByItem4OrderInfo As Ticket
    Private _SplitByItem5OrderInfo As Ticket

    Private _SplitByGuestEnabled As Boolean

    Private _BarOpenTabsEnabled As Boolean
    Private _GuestCountChangeText As String

    ''' <summary>
    ''' Integer id, 0 until an order id is stored.
    ''' </summary>
    Private _LastOrderIdSubmitted As Integer


    'Bar
    Private _BarStartTabButtonEnabled As Boolean
    Private _TerminalLocatedAtBar As Boolean
    Private _BarModifierZoomHeaderText As String
    Private _PrintReceiptButtonPathFill As String
    Private _PrintReceiptButtonText As String
    Private _TransferButtonEnabled As Boolean

    ''' <summary>
    ''' Index starts at 0, which is the first position in a zero-based list, not a marker for no
    ''' selection.
    ''' </summary>
    Private _GuestCheckSelectedItemIndex As Integer

#Region "Discount"

    Private _DiscountErrorDescription As String
    Private _DiscountAmountText As String

#End Region
    'Tablet Settings
    Private _ModifierGroupsHeaderRegularItemName As String
    Private _PriceChangeItemName As String
    Private _PriceChangeText As String
    Private _RetailSearchFilterText As String
    Private _RetailLastBarcodeScanned As String

    Private _RetailSearchByNameSelected As Boolean
    Private _RetailSearchByPLUSelected As Boolean
    Private _RetailSearchBySKUSelected As Boolean
    Private _RetailShowFavoritesSelected As Boolean

    Private _RetailSearchFilter As String
    Private _SelectedOrderItem As TicketDetail

    ''' <summary>
    ''' Fixed and percent amounts are held as separate Strings, with an Integer type field and a
    ''' Boolean error flag beside them.
    ''' </summary>
    Private _ChangeQuantityLineItemDiscountAmountFixed As String
    Private _ChangeQuantityLineItemDiscountAmountPercent As String
    Private _ChangeQuantityLineItemDiscountAmountError As Boolean
    Private _ChangeQuantityLineItemDiscountType As Integer

    ''' <summary>
    ''' Original quantity as a Double, so fractional quantities can be kept.
    ''' </summary>
    Private _ChangeQuantityOriginalQty As Double

    Private _ChangeQuantityGuestEnabled As Boolean

    ''' <summary>
    ''' Six upcharge slots, each a Text and Selected pair here and a Visible flag further down; the
    ''' slots are numbered 1 to 6 and nothing groups them into a list.
    ''' </summary>
    Private _Upcharge1Text As String
    Private _Upcharge1Selected As Boolean

    Private _Upcharge2Text As String
    Private _Upcharge2Selected As Boolean

    Private _Upcharge3Text As String
    Private _Upcharge3Selected As Boolean

    Private _Upcharge4Text As String
    Private _Upcharge4Selected As Boolean

    Private _Upcharge5Text As String
    Private _Upcharge5Selected As Boolean

    Private _Upcharge6Text As String
    Private _Upcharge6Selected As Boolean
    'Menu category
    Private _CurrentGuestText As String

    Private _SelectedMenuCategoryId As Integer

    Private _SelectedMenuCategoryName As String

    ''' <summary>
    ''' Tax as a Double, with the same precision limits as _weight.
    ''' </summary>
    Private _OrderTax As Double

    ''' <summary>
    ''' Nothing until an order is assigned.
    ''' </summary>
    Private _CurrentOrderInfo As Ticket

    'Even split
    Private _SplitEvenOrderCount As Integer

    Private _ManualCreditCardType As Integer

    ''' <summary>
    ''' Integer authorization code: leading zeros are lost, so 00123 is held as 123, and a code that
    ''' contains letters cannot be stored at all.
    ''' </summary>
    Private _ManualCreditAuthCode As Integer

    ''' <summary>
    ''' Gratuity and total as Doubles, so a value such as 10.1 is stored only approximately and may
    ''' not compare equal to the same amount worked out a different way.
    ''' </summary>
    Private _ManualCreditGratuity As Double

    Private _ManualCreditTotal As Double
    ''' <summary>
    ''' Preset texts numbered 1 to 4, each a separate String that is Nothing until assigned.
    ''' </summary>
    Private _ManualCreditPreset1Text As String
    Private _ManualCreditPreset2Text As String

    Private _ManualCreditPreset3Text As String

    Private _ManualCreditPreset4Text As String

#Region "EventPricing"
    'Event Pricing
    Private _EventPricingText As String

#End Region

#Region "Layout"

#Region "Boolean"
    ''' <summary>
    ''' Every layout flag from here starts False, so each of them reads as off until code sets it
    ''' True.
    ''' </summary>
    Private _modifiersVisible As Boolean

    Private _SettleOrderVisible As Boolean
    Private _SettleOrderCashBankVisible As Boolean

    Private _SettleOrderManualCreditVisible As Boolean

    Private _MiscVisible As Boolean

    'Items that require a change in grid layout
    Private _ScaleVisible As Boolean

    Private _DisplayGuestsPopup As Boolean

    Private _RequiredModifierMessageVisible As Boolean
    Private _RefundConfirmationVisible As Boolean
    Private _TimeBasedOrderItemsErrorVisible As Boolean
    Private _HalfQtyButtonVisible As Boolean
    Private _ThirdQtyButtonVisible As Boolean
    Private _FourthQtyButtonVisible As Boolean
    Private _FifthQtyButtonVisible As Boolean
    Private _SearchVisible As Boolean
    Private _LineItemDiscountClearButtonVisible As Boolean

    Private _LineItemDiscountVisible As Boolean
    Private _CancelTabletButtonVisible As Boolean
    Private _ServerBankButtonVisible As Boolean

    Private _TabletSettingsButtonVisible As Boolean

    Private _TabletSettingsVisible As Boolean
    Private _GratuityAmountErrorVisible As Boolean

    Private _GratuityNumberPadVisible As Boolean
    Private _SettleOrderConfirmationVisible As Boolean
    Private _OrderTotalVisible As Boolean
    Private _CompOrderConfirmationVisible As Boolean

    Private _CompOrderButtonVisible As Boolean

    Private _CompItemButtonVisible As Boolean
    Private _CompItemUndoButtonVisible As Boolean
    Private _WeightChangeVisible As Boolean
    Private _OrderTypesVisible As Boolean
    Private _ReturnToInventoryVisible As Boolean

    ' Bar Recipies
    Private _SelectedBarRecipeVisible As Boolean

    'Bar Recipes.. Can be a boolean or have a different viewmodel
    Private _BarRecipiesVisible As Boolean
    Private _CancelButtonVisible As Boolean

#Region "ButtonVisibility"
    ''' <summary>
    ''' One Boolean per button, stored apart from Enabled flags such as _CashButtonEnabled, so a
    ''' button's visible and enabled states are set independently.
    ''' </summary>
    Private _CashButtonVisible As Boolean

    Private _ChangeTableButtonVisible As Boolean

    Private _CreditButtonVisible As Boolean

    Private _DiscountButtonVisible As Boolean

    Private _EditCustomerButtonVisible As Boolean

    Private _GratuityButtonVisible As Boolean

    Private _HoldAllButtonVisible As Boolean

    Private _InfoButtonVisible As Boolean

    Private _NameButtonVisible As Boolean

    Private _LogoutButtonVisible As Boolean

    Private _LoyaltyButtonVisible As Boolean

    Private _RewardsButtonVisible As Boolean

    Private _AddNoteButtonVisible As Boolean

    Private _MiscButtonVisible As Boolean

    Private _RecallButtonVisible As Boolean

    Private _RetailButtonVisible As Boolean

    Private _TimeButtonVisible As Boolean

    Private _SettleButtonVisible As Boolean

    Private _TabletSettleButtonVisible As Boolean

    Private _SubmitButtonSmallVisible As Boolean

    Private _SubmitButtonLargeVisible As Boolean

    Private _TransferButtonVisible As Boolean

#End Region

    Private _LoyaltyCardVisible As Boolean

    Private _RewardsCardVisible As Boolean

    Private _RewardsQRCodeScanVisible As Boolean

    Private _RewardsCardNumberPadVisible As Boolean

    Private _RewardsCardInfoVisible As Boolean

    Private _LoyaltyCardInfoVisible As Boolean

    Private _LoyaltyCardNotFoundVisible As Boolean
    Private _LoyaltyCardErrorVisible As Boolean

    Private _BarTabOverLimitVisible As Boolean

    Private _GratuityVisible As Boolean
    Private _AutomaticGratuityVisible As Boolean

    Private _GratuityButtonsVisible As Boolean


    Private _OrderInfoVisible As Boolean
    Private _EditButtonVisible As Boolean
    Private _RemoveItemButtonVisible As Boolean
    Private _RemoveItemUndoButtonVisible As Boolean

    Private _CombineOrderVisible As Boolean
    Private _SplitMethodVisible As Boolean

    ''' <summary>
    ''' Even, guest and item split flags are separate Booleans; nothing in these fields stops more
    ''' than one of them from being True at once.
    ''' </summary>
    Private _SplitEvenVisible As Boolean
    Private _SplitByGuestVisible As Boolean

    Private _SplitByItemVisible As Boolean

    Private _GuestCountChangeErrorVisible As Boolean
    Private _GuestCountChangeVisible As Boolean
    Private _NewBarTabVisible As Boolean
    Private _BarShortcutsButtonVisible As Boolean
    Private _BarRecipesButtonVisible As Boolean
    Private _BarAddRoundButtonVisible As Boolean
    Private _BarOpenTabsButtonVisible As Boolean
    Private _BarStartTabButtonVisible As Boolean
    Private _BarModifiersZoomVisible As Boolean
    Private _BarModifiersVisible As Boolean
    Private _TransferVisible As Boolean
    Private _DiscountSelectedErrorVisible As Boolean

    Private _DiscountErrorVisible As Boolean

    Private _DiscountsVisible As Boolean

    Private _PriceChangeErrorVisible As Boolean

    Private _PriceChangeVisible As Boolean

    Private _RetailLetterButtonsVisible As Boolean

    Private _RetailNumberButtonsVisible As Boolean
    Private _RetailVisible As Boolean

    Private _ChangeQuantityHoldItemVisible As Boolean

    Private _ChangeQuantityHoldItemUndoVisible As Boolean

    Private _RemovedItemReasonsVisible As Boolean

    Private _QuantityVisible As Boolean

    Private _LogoutVisible As Boolean
    Private _CancelOrderVisible As Boolean

    Private _VerifyRetailInventoryVisible As Boolean


    Private _UpchargeRowVisible As Boolean
    ''' <summary>
    ''' Six Visible flags matching the six upcharge Text and Selected pairs; _UpchargeRowVisible is
    ''' a separate field, not computed from them.
    ''' </summary>
    Private _Upcharge1Visible As Boolean

    Private _Upcharge2Visible As Boolean

    Private _Upcharge3Visible As Boolean

    Private _Upcharge4Visible As Boolean

    Private _Upcharge5Visible As Boolean

    Private _Upcharge6Visible As Boolean

    ' Menu categories and items
    Private _RegularMenuVisible As Boolean

    ''' <summary>
    ''' Regular and bar menu flags are separate Booleans, both False until set.
    ''' </summary>
    Private _BarMenuVisible As Boolean

    ' Guest Name
    Private _GuestNameVisible As Boolean

#End Region
#End Region

End Class
End Namespace
