' Holds the private state behind Repository. That state includes commands and flags for a menu
' item editor, two service clients and cloud settings, the signed-in user and that user's
' permission, lookup lists, printer and display settings, store identifiers, integration settings,
' a long run of String fields named _TT_ and the current language id. No field has an initializer,
' so each starts at its type's default: Nothing for references and strings, False for Boolean, 0
' for Integer and Date.MinValue for Date. Because the class is Partial, every Partial declaration
' of Repository compiles into one type, and any member declared in any of them can read and write
' these Private fields. No call order is enforced here, so a member that reads a field cannot
' assume it was assigned and must handle its default.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Input
Imports LormeTia
Imports PosExtensions.SevenShifts
Imports PosExtensions.UberEats.Models

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

#Region "EditItemMenu"
    ''' <summary>
    ''' These fields back properties that screens bind to through INotifyPropertyChanged.
    ''' Xamarin.Forms rereads a bound value only when PropertyChanged is raised with that property's
    ''' name, so writing one of these fields directly leaves the screen showing the old value. The
    ''' two editor commands are Nothing until assigned, and a button bound to a Nothing command does
    ''' nothing when pressed.
    ''' </summary>
    Private _ShowMenuItemEditorCommand As ICommand
    ''' <summary>
    ''' The field is typed as the ICommand interface, so any implementation can be stored. A bound
    ''' control asks CanExecute before calling Execute, and its enabled state follows that answer.
    ''' It asks again only when the command raises CanExecuteChanged, so a change in what the
    ''' command allows stays unseen until that event fires. Storing a different command object here
    ''' reaches a bound control only after the matching property change is raised.
    ''' </summary>
    Private _HideEditorCommand As ICommand
    ''' <summary>
    ''' Booleans start False, so the regular menu item editor begins hidden and edit mode begins
    ''' off.
    ''' </summary>
    Private _RegularMenuItemEditorVisible As Boolean
    ''' <summary>
    ''' This flag is independent of _RegularMenuItemEditorVisible, and nothing in these declarations
    ''' ties the two. Edit mode can be True while the editor is hidden, or the reverse. A member
    ''' that opens or closes the editor in edit mode has to set both flags and announce both.
    ''' Otherwise a view bound to one flag disagrees with a view bound to the other.
    ''' </summary>
    Private _IsEditMode As Boolean
#End Region

    ''' <summary>
    ''' Both clients are Nothing until assigned, and any call made through either one before then
    ''' throws NullReferenceException.
    ''' </summary>
    Private _HttpClient As HttpClientAPI.Repository
    ''' <summary>
    ''' _HttpClient and this client are separate objects with separate lifetimes, and assigning one
    ''' leaves the other Nothing. Code that chooses between them has to test each for Nothing on its
    ''' own. One being set does not mean the other is.
    ''' </summary>
    Private _CloudServiceClient As CloudClient.ClientLibrary
    ''' <summary>
    ''' This stays Nothing until the settings are assigned, so read its members only after a Nothing
    ''' check.
    ''' </summary>
    Private _CloudServiceSettings As CloudServiceSettingsInfo
    ''' <summary>
    ''' The signed-in user and that user's permission record stay Nothing until someone signs in.
    ''' Code that reads a permission through _CurrentPermission has to handle Nothing for that
    ''' state, or it throws NullReferenceException.
    ''' </summary>
    Private _CurrentUser As User
    ''' <summary>
    ''' This field has the same type as the entries of _PermissionsListAll, yet nothing here keeps
    ''' it in step with _CurrentUser. When the signed-in user changes, this field keeps the previous
    ''' user's permission until it is reassigned. Both fields should be replaced together, and
    ''' cleared together on sign-out, or permission checks read the wrong record.
    ''' </summary>
    Private _CurrentPermission As Permission
    ''' <summary>
    ''' The list fields from here on start as Nothing, not as empty lists. Nothing means the list
    ''' was never assigned, while an empty list means it was assigned with no entries. For Each and
    ''' Count on Nothing throw, so check for Nothing first. A List(Of T) raises no change events, so
    ''' a bound view does not see items added or removed in place. Only assigning a new list and
    ''' raising PropertyChanged reaches the view.
    ''' </summary>
    Private _StoreMessages As List(Of StoreMessage)
    ''' <summary>
    ''' The check order is a Nothing test first, then Count. Example: while the field is Nothing, If
    ''' _AgeVerificationMethods.Count = 0 throws NullReferenceException. If _AgeVerificationMethods
    ''' Is Nothing OrElse _AgeVerificationMethods.Count = 0 returns True without touching Count,
    ''' because OrElse skips its right side once the left side is True.
    ''' </summary>
    Private _AgeVerificationMethods As List(Of AgeVerificationMethod)
    ''' <summary>
    ''' This list is separate from the _TableStatusEnabled flag. The list can be filled while the
    ''' flag is False, and the flag can be True while the list is still Nothing. Code that uses
    ''' table statuses only when the flag is set still has to check this list before reading it.
    ''' </summary>
    Private _TableStatusDefinitions As List(Of TableStatusDefinition)
    ''' <summary>
    ''' This is a single settings object, not a list, and reading any of its members needs a Nothing
    ''' check first. The null-conditional form _RewardsServiceSettings?.Member returns Nothing
    ''' instead of throwing. For a value-typed member the result becomes nullable, and an If on a
    ''' Boolean? that is Nothing takes the False branch.
    ''' </summary>
    Private _RewardsServiceSettings As RewardsServiceSettings
    ''' <summary>
    ''' This is also a single object that starts as Nothing. Assigning _DeliveryZones does not
    ''' assign it, and neither field refers to the other here. A member that needs both the zones
    ''' and the map settings must check each one.
    ''' </summary>
    Private _DeliveryMapSettings As DeliveryMapSettings
    ''' <summary>
    ''' Entries are Integer?, so the list can hold Nothing values, and .Value may be read only after
    ''' HasValue is True. Comparing a Nothing entry with an Integer such as _CurrentLanguageId
    ''' yields Nothing in Visual Basic, and an If treats that as False.
    ''' </summary>
    Private _LanguagesInUse As List(Of Integer?)
    ''' <summary>
    ''' Refund, no-sale, void and removed-item reasons are kept in four separate lists of four
    ''' separate types. An entry added to one never appears in another, so a reason has to be added
    ''' to the list of its own kind.
    ''' </summary>
    Private _RefundReasons As List(Of RefundReason)
    Private _NoSaleReasons As List(Of NoSaleReason)
    ''' <summary>
    ''' Despite the Text in its name, this field holds a MiniReportHeaderText object, not a String.
    ''' The String rules of the _TT_ fields below, such as &amp; treating Nothing as no text, do not
    ''' apply to it. Reading a member of it while it is Nothing throws.
    ''' </summary>
    Private _MiniReportHeaderText As MiniReportHeaderText
    Private _CustomerAccounts As List(Of CustomerAccount)
    Private _TransactionTypes As List(Of TransactionType)
    Private _ForeignCurrencies As List(Of ForeignCurrency)
    ''' <summary>
    ''' Two permission lists are kept side by side: this list of PermissionMapping entries and
    ''' _PermissionsListAll of Permission entries. Nothing in these declarations links an entry in
    ''' one to an entry in the other. Replacing either list leaves the other unchanged, so the two
    ''' can be out of step until both are replaced.
    ''' </summary>
    Private _PermissionMapListAll As List(Of PermissionMapping)
    Private _PermissionsListAll As List(Of Permission)
    Private _OrderTypes As List(Of OrderType)
    ''' <summary>
    ''' _CurrentUser is a single User held apart from this list. Replacing _Users with a new list
    ''' does not update _CurrentUser. If the new list holds newly created objects, the current user
    ''' and the matching entry are different instances, and a test with Is between them returns
    ''' False.
    ''' </summary>
    Private _Users As List(Of User)
    ''' <summary>
    ''' Three language fields work apart: this list of Language objects, _LanguagesInUse of nullable
    ''' Integers and the Integer _CurrentLanguageId. None is derived from the others here. Replacing
    ''' this list leaves the in-use ids and the current id as they were, and an id in
    ''' _LanguagesInUse need not match any Language in this list.
    ''' </summary>
    Private _LanguageList As List(Of Language)
    Private _CustomerTypesList As List(Of CustomerType)
    Private _DeliveryZones As List(Of DeliveryZone)
    ''' <summary>
    ''' _Discounts and _DiscountAssignments are separate lists. Removing or replacing an entry here
    ''' does not touch _DiscountAssignments, and the reverse holds too. A member that changes
    ''' discounts has to update both lists itself if they must agree.
    ''' </summary>
    Private _Discounts As List(Of Discount)
    Private _DiscountAssignments As List(Of DiscountAssignment)
    Private _Taxes As List(Of Tax)
    Private _RemovedItemReasons As List(Of RemovedItemReason)
    ''' <summary>
    ''' This is an ObservableCollection, unlike the List fields around it. Add, Remove and Clear
    ''' raise CollectionChanged, so a bound view updates item by item without the field being
    ''' replaced. The event is raised on whichever thread makes the change.
    ''' </summary>
    Private _SeatingCharts As ObservableCollection(Of SeatingChart)
    ''' <summary>
    ''' Unlike _SeatingCharts just above, this is a plain List, so adding a detail raises no event.
    ''' A view bound to it stays unchanged until the whole list is replaced and announced. Nothing
    ''' here keeps this list in step with the charts: removing a chart from _SeatingCharts leaves
    ''' this list as it was.
    ''' </summary>
    Private _SeatingChartDetails As List(Of SeatingChartDetail)
    ''' <summary>
    ''' Nothing in these declarations ties this list to _PriceRules. Event prices and price rules
    ''' are held apart, and a member that applies prices has to read each list it needs and check
    ''' each for Nothing.
    ''' </summary>
    Private _EventPricing As List(Of EventPricing)
    ''' <summary>
    ''' The _TT_ String fields further down are storage separate from this list. Filling
    ''' _Translations does not set any of them, and setting one of them adds no entry here. Each
    ''' text field changes only when it is assigned on its own.
    ''' </summary>
    Private _Translations As List(Of TranslationsReference)
    Private _KeyboardMapList As List(Of KeyboardMap)

    ''' <summary>
    ''' Each printer settings object is a single instance that stays Nothing until assigned.
    ''' _LabelPrinterDeviceSettings below is a list, separate from the single _LabelPrinterSettings
    ''' object.
    ''' </summary>
    Private _ReceiptPrinterSettings As ReceiptPrinterSettings
    ''' <summary>
    ''' Receipt, prep and label printer settings are three unrelated objects. Any one of them can be
    ''' Nothing while another is set, so code that prints has to check the specific object it uses
    ''' rather than infer it from the others.
    ''' </summary>
    Private _PrepPrinterSettings As PrepPrinterSettings
    Private _LabelPrinterSettings As LabelPrinterSettings
    Private _LabelPrinterDeviceSettings As List(Of LabelPrinterDeviceSetting)
    Private _CreditCardSignatureSlipSettings As CreditCardSignatureSlipSettings
    ''' <summary>
    ''' The element type is written uiTransactionButton with a lower-case u. Visual Basic type names
    ''' ignore case, so uiTransactionButton and UiTransactionButton name the same type. A second
    ''' type whose name differs only by case in the same namespace does not compile.
    ''' </summary>
    Private _UiTransactionButtons As List(Of uiTransactionButton)
    Private _PhoneFormatSettings As PhoneFormatSettings
    Private _InventoryItemAssignments As List(Of InventoryItemAssignment)
    ''' <summary>
    ''' _AppTheme and _TitleBar are separate single objects that both start as Nothing. Assigning a
    ''' theme does not assign a title bar. A member that reads either one must check that particular
    ''' field for Nothing first.
    ''' </summary>
    Private _AppTheme As AppTheme
    Private _TitleBar As TitleBar
    ''' <summary>
    ''' This is the last of the four reason lists. It holds VoidReason entries only, apart from the
    ''' refund, no-sale and removed-item reasons.
    ''' </summary>
    Private _VoidReasons As List(Of VoidReason)

    ''' <summary>
    ''' These strings start as Nothing, not as an empty string. String.IsNullOrEmpty covers both
    ''' states, while calling a member such as Trim or Length on Nothing throws.
    ''' </summary>
    Private _MerchantId As String
    ''' <summary>
    ''' _MerchantId and _StoreId are set apart from each other, and either can be Nothing while the
    ''' other holds text. Len(_StoreId) returns 0 while the field is Nothing, whereas
    ''' _StoreId.Length throws. Concatenation with &amp; also treats Nothing as no text: "Store "
    ''' &amp; _StoreId gives "Store " until the field is assigned.
    ''' </summary>
    Private _StoreId As String
    Private _WordFilters As List(Of WordFilter)
    Private _OrderEventDefinitions As List(Of OrderEventDefinition)
    ''' <summary>
    ''' These plain string lists are Nothing until assigned. List(Of String) does nothing to stop
    ''' duplicate entries.
    ''' </summary>
    Private _StreetsList As List(Of String)
    ''' <summary>
    ''' _StreetsList and _CitiesList are two independent lists of plain strings. No index pairs a
    ''' street with a city here. The lists can have different counts, and sorting or filtering one
    ''' does not reorder the other.
    ''' </summary>
    Private _CitiesList As List(Of String)
    ''' <summary>
    ''' Date is a value type, so until it is assigned it holds Date.MinValue rather than Nothing. A
    ''' start time that was never set cannot be told apart from that value by this field alone. A
    ''' Date carries a time of day as well as a date.
    ''' </summary>
    Private _BusinessDayStartTime As Date
    Private _PriceRules As List(Of PriceRule)
    ''' <summary>
    ''' These flags start False until they are assigned.
    ''' </summary>
    Private _TableStatusEnabled As Boolean
    Private _ShowSubmitConfirmation As Boolean
    Private _DebugLogEnabled As Boolean
    ''' <summary>
    ''' _BusinessName is separate from _TT_BUSINESSNAME further down. Both start as Nothing, and
    ''' assigning one leaves the other unchanged.
    ''' </summary>
    Private _BusinessName As String
    ''' <summary>
    ''' SevenShiftsSettingsInfo and SevenShiftsApi come from the imported PosExtensions.SevenShifts
    ''' namespace. The settings object and _SevenShiftsApi are separate fields: assigning the
    ''' settings does not create the API object. Replacing this field afterwards does not change an
    ''' API object already stored in _SevenShiftsApi.
    ''' </summary>
    Private _SevenShiftsSettings As SevenShiftsSettingsInfo
    ''' <summary>
    ''' This is Nothing until an instance is created, and calls made through it before then throw.
    ''' </summary>
    Private _SevenShiftsApi As SevenShiftsApi
    ''' <summary>
    ''' UberEatsSettingsInfo comes from the imported PosExtensions.UberEats.Models namespace. Only
    ''' this settings object is held for it, as a single instance that stays Nothing until assigned,
    ''' so each member read needs a Nothing check first.
    ''' </summary>
    Private _UberEatsSettings As UberEatsSettingsInfo
    ''' <summary>
    ''' This starts False until it is assigned.
    ''' </summary>
    Private _PermissionOverrideValue As Boolean

#Region "Translations"
    ''' <summary>
    ''' Visual Basic names are case-insensitive, so the mixed casing in this region (_TT_All,
    ''' _TT_BarTabId, _TT_CheckedIn) carries no meaning. A new field that matches an existing one in
    ''' letters but not in case, such as _TT_ALL beside _TT_All, is a duplicate declaration. Each
    ''' text stays Nothing until it is assigned, and a Xamarin.Forms Label bound to Nothing shows no
    ''' text rather than failing.
    ''' </summary>
    Private _TT_CARDALREADYACTIVATEDUSEADDVALUE As String
    ''' <summary>
    ''' _TT_PERMISSIONOVERRIDES is a String and has no storage link to the Boolean
    ''' _PermissionOverrideValue. Setting the text does not change the flag, and the flag starts
    ''' False whatever text is loaded.
    ''' </summary>
    Private _TT_PERMISSIONOVERRIDES As String
    Private _TT_PERMISSIONDENIED As String
    Private _TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME As String
    Private _TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION As String
    Private _TT_OVERRIDEREQUIRED As String
    Private _TT_INSTOCK As String
    Private _TT_NOTVALIDON As String
    Private _TT_ADJUSTORDERPRICE As String
    Private _TT_UPDATEORDERREADYTIME As String
    Private _TT_DELIVERYPARTNERFEEDBACK As String
    Private _TT_READYNOW As String
    Private _TT_SELECTTHEREASONTOCANCELTHEORDER As String
    Private _TT_SELECTTHEREASONTOREJECTTHEORDER As String
    Private _TT_MARKTHEORDERREADY As String
    Private _TT_MARKTHEORDERREADYFORPICKUP As String
    Private _TT_SELECTTHEORDERREADYTIME As String
    Private _TT_FULFILLMENTISSUES As String
    Private _TT_MANAGEORDER As String
    ''' <summary>
    ''' _TT_STARTBREAK and _TT_ENDBREAK are separate strings, and loading one does not load the
    ''' other. A member that uses both needs both assigned, or one of them reads Nothing.
    ''' </summary>
    Private _TT_STARTBREAK As String
    Private _TT_ENDBREAK As String
    Private _TT_DELIVERYAPPMOBILEDEVICECODE As String
    Private _TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO As String
    Private _TT_VERIFICATIONCODE As String
    Private _TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE As String
    Private _TT_NEWDEVICEREGISTRATION As String
    Private _TT_ACCOUNT As String
    Private _TT_ACCOUNTID As String
    Private _TT_ACCOUNTSTATUS As String
    Private _TT_ACCRUED As String
    Private _TT_ACCTNUMBER As String
    Private _TT_ACTIVATE As String
    Private _TT_ACTIVATED As String
    Private _TT_ACTIVETIMERSMESSAGE As String
    Private _TT_ADD As String
    Private _TT_ADDAMODIFIERTO As String
    Private _TT_ADDANEWMENUITEMCOUNTER As String
    Private _TT_ADDANYWAY As String
    Private _TT_ADDEDTOORDER As String
    Private _TT_ADDGRATUITY As String
    Private _TT_ADDITIONALPAYMENT As String
    Private _TT_ADDNAME As String
    Private _TT_ADDNEW As String
    ''' <summary>
    ''' _TT_ADDNOTE and _TT_ADDNOTES differ only by the final S and are separate fields. The same
    ''' holds for pairs such as _TT_ADULT and _TT_ADULTS or _TT_DISCOUNT and _TT_DISCOUNTS.
    ''' Referring to the wrong one of a pair compiles without complaint and reads the other text.
    ''' </summary>
    Private _TT_ADDNOTE As String
    Private _TT_ADDNOTES As String
    Private _TT_ADDRESS As String
    Private _TT_ADDRESSLINE2 As String
    Private _TT_ADDRESSLINE3 As String
    Private _TT_ADDRESSNOTES As String
    Private _TT_ADDROUND As String
    Private _TT_ADDTIP As String
    Private _TT_ADDTOORDER As String
    Private _TT_ADDVALUE As String
    Private _TT_ADDVALUETOTAL As String
    Private _TT_ADJUSTTIP As String
    Private _TT_ADULT As String
    Private _TT_ADULTS As String
    Private _TT_AGE As String
    Private _TT_AGEVERIFICATIONREQUIRED As String
    ''' <summary>
    ''' Case is ignored, so a reference spelled _TT_ALL or _TT_all anywhere in this class resolves
    ''' to this field.
    ''' </summary>
    Private _TT_All As String
    Private _TT_ALLITEMSSHOWN As String
    Private _TT_ALLOWADDITIONALITEM As String
    Private _TT_ALLOWOVERRIDE As String
    Private _TT_ALLPLUITEMSSHOWN As String
    Private _TT_ALLSKUITEMSSHOWN As String
    Private _TT_ALLSTATIONS As String
    Private _TT_ALLSTATIONSALLDRAWERS As String
    ''' <summary>
    ''' _TT_AllTypes is one identifier, not _TT_All with something appended. Visual Basic reads the
    ''' whole name, so _TT_ALLTYPES anywhere in the class resolves here, not to _TT_All.
    ''' </summary>
    Private _TT_AllTypes As String
    Private _TT_ALLUSERS As String
    Private _TT_ALTERNATEPHONE As String
    ''' <summary>
    ''' _TT_AM and _TT_PM are independent strings, and nothing here picks one of them by the hour. A
    ''' member that builds a time text must choose the field itself, and either field can still be
    ''' Nothing. Example: "9:30 " &amp; _TT_AM gives "9:30 " while _TT_AM is unassigned.
    ''' </summary>
    Private _TT_AM As String
    Private _TT_AMOUNT As String
    Private _TT_AMOUNTTENDERED As String
    Private _TT_AMOUNTTENDEREDFOREIGN As String
    Private _TT_AMOUNTTENDEREDLOCAL As String
    Private _TT_AMOUNTTOMYHOUSEACCOUNT As String
    Private _TT_ANYTABLE As String
    Private _TT_APPLICATIONTHEME As String
    Private _TT_ARCHIVED As String
    Private _TT_ARRIVALTIME As String
    Private _TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW As String
    Private _TT_ASSIGNTONEXTGUEST As String
    Private _TT_AT As String
    Private _TT_ATLEASTONEADDRESSISREQUIRED As String
    Private _TT_AUTHCODE As String
    Private _TT_AUTHORIZEDAMOUNT As String
    Private _TT_AUTOMATIC As String
    Private _TT_AUTOMATICGRATUITY As String
    Private _TT_AUTOMATICGRATUITYSETTINGS As String
    Private _TT_AUTOMATICSTARTUPDESCRIPTION As String
    Private _TT_AUTOMATICSTARTUPDISABLED As String
    Private _TT_AUTOMATICSTARTUPENABLED As String
    Private _TT_AVAILABLE As String
    Private _TT_AVAILABLEBALANCE As String
    Private _TT_AVAILABLEBONUS As String
    Private _TT_AVERAGE As String
    Private _TT_AVERAGEDURATION As String
    Private _TT_AVERAGEORDER As String
    Private _TT_BACK As String
    Private _TT_BACKGROUNDEND As String
    Private _TT_BACKGROUNDSTART As String
    Private _TT_BACKOFFICE As String
    Private _TT_BACKSPACEBUTTON As String
    Private _TT_BACKTOLIST As String
    Private _TT_BACKTOMENU As String
    Private _TT_BADGEID As String
    Private _TT_BALANCE As String
    Private _TT_BALANCEDUE As String
    Private _TT_BANK As String
    Private _TT_BANKREPORT As String
    Private _TT_BARCODE As String
    Private _TT_BARITEMSALESREPORT As String
    Private _TT_BARMENU As String
    Private _TT_BARTAB As String
    ''' <summary>
    ''' _TT_BarTabId, _TT_CashDrawerId, _TT_CashDropId and _TT_DrawerResetId end in Id but are typed
    ''' String like every field in this region. The suffix does not make them numbers, and they hold
    ''' whatever text is assigned.
    ''' </summary>
    Private _TT_BarTabId As String
    Private _TT_BARTABLIMIT As String
    Private _TT_BARTABOPTIONS As String
    Private _TT_BARTABS As String
    Private _TT_BATCH As String
    Private _TT_BATCHSETTLEMENT As String
    Private _TT_BEVERAGESELECTIONREQUIRED As String
    Private _TT_BEVERAGESELECTIONREQUIREDFOR As String
    Private _TT_BLOCK As String
    Private _TT_BLOCKNUMBER As String
    Private _TT_BONUSTODATE As String
    Private _TT_BULKITEMWEIGHTENTRY As String
    Private _TT_BUSINESSNAME As String
    Private _TT_CALLAVOICENUMBERFORAUTHORIZATION As String
    Private _TT_CALLCENTER As String
    Private _TT_CALLCENTERMESSAGES As String
    Private _TT_CALLCENTERORDER As String
    ''' <summary>
    ''' _TT_CANCEL and _TT_CANCELBUTTON are separate texts, as are _TT_CONTINUE and
    ''' _TT_CONTINUEBUTTON. Reading one never falls back to the other when it is Nothing; any such
    ''' fallback has to be written by the code that reads them.
    ''' </summary>
    Private _TT_CANCEL As String
    Private _TT_CANCELAMOUNT As String
    Private _TT_CANCELBUTTON As String
    Private _TT_CANCELCLOCKOUT As String
    Private _TT_CANCELDELIVERY As String
    Private _TT_CANCELDEPOSIT As String
    Private _TT_CANCELED As String
    Private _TT_CANCELMANUALCARDENTRY As String
    Private _TT_CANCELORDER As String
    Private _TT_CANCELORDERCONFIRMATION As String
    Private _TT_CANCELORDERCONFIRMATIONTEXT As String
    Private _TT_CANCELPAYMENT As String
    Private _TT_CANCELPAYOUT As String
    Private _TT_CANCELPRICECHANGE As String
    Private _TT_CANCELRESERVATION As String
    Private _TT_CANCELSERVERTRANSFER As String
    Private _TT_CANCELTAB As String
    Private _TT_CANCELVOID As String
    Private _TT_CANCELWEIGHTENTRY As String
    Private _TT_CAPTURE As String
    Private _TT_CARD As String
    Private _TT_CARDDEACTIVATED As String
    Private _TT_CARDEXPIRED As String
    Private _TT_CARDHOLDER As String
    Private _TT_CARDID As String
    Private _TT_CARDISSUER As String
    Private _TT_CARDNOTFOUND As String
    Private _TT_CARDOUTOFFUNDS As String
    Private _TT_CARDSTATUS As String
    Private _TT_CARDSWIPE As String
    Private _TT_CARDTRACK As String
    Private _TT_CARDTYPE As String
    Private _TT_CASH As String
    Private _TT_CASHBACK As String
    Private _TT_CASHBANK As String
    Private _TT_CASHDISCOUNT As String
    Private _TT_CASHDRAWER As String
    Private _TT_CASHDRAWERCOUNT As String
    Private _TT_CashDrawerId As String
    Private _TT_CASHDRAWEROPEN As String
    Private _TT_CASHDRAWERS As String
    Private _TT_CASHDRAWERSETTINGS As String
    Private _TT_CASHDROPDELETECONFIRMATION As String
    Private _TT_CashDropId As String
    Private _TT_CASHDROPS As String
    Private _TT_CASHGRATUITIESDECLARATION As String
    Private _TT_CASHIER As String
    Private _TT_CASHINDRAWER As String
    Private _TT_CASHPAIDOUT As String
    Private _TT_CASHPAYOUT As String
    Private _TT_CHANGE As String
    Private _TT_CHANGECUSTOMER As String
    Private _TT_CHANGEDRIVER As String
    Private _TT_CHANGEDUE As String
    Private _TT_CHANGEDUEFOREIGN As String
    Private _TT_CHANGEDUEINCLUDES As String
    Private _TT_CHANGEITEMNAME As String
    Private _TT_CHANGELOYALTYCARD As String
    Private _TT_CHANGENAME As String
    Private _TT_CHANGEPAYMENTMETHOD As String
    Private _TT_CHANGEQUANTITYORGUEST As String
    Private _TT_CHANGEREWARDSCARD As String
    Private _TT_CHANGESTARTTIME As String
    Private _TT_CHANGETABLE As String
    Private _TT_CHANGETHECUSTOMERNAME As String
    Private _TT_CHANGEWEIGHT As String
    Private _TT_CHARGE As String
    Private _TT_CHARGEAMOUNT As String
    ''' <summary>
    ''' _TT_CheckedIn and _TT_CHECKIN differ by two letters, not only by case, so they are distinct
    ''' fields. Writing _TT_CHECKEDIN anywhere in the class resolves to this one.
    ''' </summary>
    Private _TT_CheckedIn As String
    Private _TT_CHECKID As String
    Private _TT_CHECKIN As String
    Private _TT_CHECKINALL As String
    Private _TT_CHECKINDELIVERY As String
    Private _TT_CHECKS As String
    Private _TT_CHILD As String
    Private _TT_CHILDREN As String
    Private _TT_CITY As String
    Private _TT_CLEAR As String
    Private _TT_CLEARALL As String
    Private _TT_CLEARALLMENUITEMCOUNTERS As String
    Private _TT_CLICKADDTOADDANEWADDRESS As String
    Private _TT_CLICKDELETETODELETETHESELECTEDADDRESS As String
    Private _TT_CLICKSAVEIFTHISISANEWLOYALTYCARD As String
    Private _TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN As String
    Private _TT_CLICKTOSAVE As String
    Private _TT_CLOCKEDINAT As String
    Private _TT_CLOCKEDINSINCE As String
    Private _TT_CLOCKEDOUTAT As String
    Private _TT_CLOCKIN As String
    Private _TT_CLOCKOUT As String
    Private _TT_CLOCKOUTATENDOFSHIFT As String
    Private _TT_CLOSE As String
    Private _TT_CLOSEZENRAREX As String
    Private _TT_CLOSETAB As String
    Private _TT_CLOUDSERVICECONNECTIONERROR As String
    Private _TT_COIN As String
    Private _TT_COLD As String
    Private _TT_COMBINE As String
    Private _TT_COMP As String
    Private _TT_COMPITEM As String
    Private _TT_COMPORDER As String
    Private _TT_COMPORDERCONFIRMATIONMESSAGE As String
    Private _TT_COMPOSE As String
    Private _TT_COMPSBYITEMTYPE As String
    Private _TT_CONFIRM As String
    Private _TT_CONFIRMATION As String
    Private _TT_CONFIRMED As String
    Private _TT_CONFIRMMESSAGEDELETE As String
    Private _TT_CONFIRMTRANSACTIONDETAILSTOPROCEED As String
    Private _TT_CONTINUE As String
    Private _TT_CONTINUEBUTTON As String
    Private _TT_ConvertedToRegularOrder As String
    Private _TT_COUNT As String
    Private _TT_COUNTDRAWER As String
    Private _TT_CREDIT As String
    Private _TT_CREDITCARDFEES As String
    Private _TT_CREDITCARDS As String
    Private _TT_CREDITCARDTIPSREPORT As String
    Private _TT_CREDITCARDTOTALS As String
    Private _TT_CREDITCARDTRANSACTIONS As String
    Private _TT_CURRENCY As String
    Private _TT_CURRENTBUSINESSDAYTRANSACTIONS As String
    Private _TT_CURRENTDAYALLPOSSTATIONS As String
    Private _TT_CURRENTDEPOSITS As String
    Private _TT_CURRENTDISCOUNT As String
    Private _TT_CURRENTLIABILTIES As String
    Private _TT_CURRENTLINEITEMDISCOUNTFOR As String
    Private _TT_CURRENTLOCATION As String
    Private _TT_CURRENTORDERDISCOUNTS As String
    Private _TT_CURRENTPRICE As String
    Private _TT_CURRENTQUANTITY As String
    Private _TT_CURRENTSELECTION As String
    Private _TT_CURRENTSTATUS As String
    Private _TT_CUSTOMER As String
    Private _TT_CUSTOMERACCOUNT As String
    Private _TT_CUSTOMERACCOUNTBARCODE As String
    Private _TT_CUSTOMERACCOUNTBARCODEDESCRIPTION As String
    Private _TT_CUSTOMERACCOUNTPAYMENT As String
    Private _TT_CUSTOMERACCOUNTSTATUS As String
    Private _TT_CUSTOMERACCOUNTSUMMARY As String
    Private _TT_CUSTOMERACCOUNTTRANSACTION As String
    Private _TT_CUSTOMERBLOCKED As String
    Private _TT_CUSTOMERIMAGE As String
    Private _TT_CUSTOMERINFORMATION As String
    Private _TT_CUSTOMERLOOKUP As String
    Private _TT_CUSTOMERNAME As String
    Private _TT_CUSTOMERNOTES As String
    Private _TT_CUSTOMERRECEIPT As String
    Private _TT_CUSTOMERSINCE As String
    Private _TT_CUSTOMERTYPE As String
    Private _TT_CUSTOMPAYMENT As String
    Private _TT_DARKBACKGROUND As String
    Private _TT_DATABASE As String
    Private _TT_DATABASEUPDATEINPROGRESS As String
    Private _TT_DATE As String
    Private _TT_DATEBLOCKED As String
    Private _TT_DATEISSUED As String
    Private _TT_DATESOLD As String
    Private _TT_DAYS As String
    Private _TT_DEACTIVATE As String
    Private _TT_DEBITSALE As String
    Private _TT_DEDUCT As String
    Private _TT_DEDUCTED As String
    Private _TT_DEFAULTATTHISSTATION As String
    Private _TT_DEFAULTNUMBEROFGUESTS As String
    Private _TT_DELAY As String
    Private _TT_DELAYORDER As String
    Private _TT_DELETE As String
    Private _TT_DELETECURRENTASSIGNMENT As String
    Private _TT_DELETEWHENENDOFDAYISRUN As String
    Private _TT_DELIVERIES As String
    Private _TT_DELIVERIESOUT As String
    Private _TT_DELIVERY As String
    Private _TT_DELIVERYCHARGE As String
    Private _TT_DELIVERYCHARGEDETAILS As String
    Private _TT_DELIVERYCHARGES As String
    Private _TT_DELIVERYCOMPLETE As String
    Private _TT_DELIVERYOUT As String
    Private _TT_DELIVERYSENTOUT As String
    Private _TT_DELIVERYTRANSFERRED As String
    Private _TT_DEPOSIT As String
    Private _TT_DEPOSITTYPE As String
    Private _TT_DESIGNER As String
    Private _TT_DETAILS As String
    Private _TT_DEVICE As String
    Private _TT_DEVICEHISTORY As String
    Private _TT_DISABLECARD As String
    Private _TT_DISABLED As String
    Private _TT_DISCARDCHANGESANDEXIT As String
    Private _TT_DISCARDCHANGESANDRELOADORDER As String
    Private _TT_DISCARDCHANGESANDRETURNTOMAINSCREEN As String
    Private _TT_DISCARDCHANGESANDSTARTNEWORDER As String
    Private _TT_DISCOUNT As String
    Private _TT_DISCOUNTS As String
    Private _TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER As String
    Private _TT_DISTANCE As String
    Private _TT_DONOTPRINT As String
    Private _TT_DONOTRETURNTOINVENTORY As String
    Private _TT_DOWNLOADINGACTIVEDEVICEINFORMATION As String
    Private _TT_DOYOUWANTTOSHUTDOWNTHEAPP As String
    Private _TT_DRAWER As String
    Private _TT_DRAWERCOUNTBALANCED As String
    Private _TT_DRAWERCOUNTCORRECT As String
    Private _TT_DRAWERCOUNTOVER As String
    Private _TT_DRAWERCOUNTSHORT As String
    Private _TT_DRAWEROPEN As String
    Private _TT_DRAWERREPORT As String
    Private _TT_DRAWERRESET As String
    Private _TT_DrawerResetId As String
    Private _TT_DRAWERSTART As String
    Private _TT_DRAWERSTARTAMOUNT As String
    Private _TT_DRAWERSTARTAMOUNTDESCRIPTION As String
    Private _TT_DRINKRECIPIES As String
    ''' <summary>
    ''' The mixed case has no effect, and _TT_DRIVER resolves here. This field is not the same as
    ''' _TT_SELECTTHEDRIVER or _TT_CHANGEDRIVER, each of which holds its own text.
    ''' </summary>
    Private _TT_Driver As String
    Private _TT_DRIVERLIABILITIES As String
    Private _TT_DRIVERLIABILITYREPORT As String
    Private _TT_DRIVERREPORT As String
    Private _TT_DRW As String
    Private _TT_DUE As String
    Private _TT_DURATION As String
    Private _TT_EDIT As String
    Private _TT_EDITCUSTOMER As String
    Private _TT_EDITLIMIT As String
    Private _TT_EDITNAME As String
    Private _TT_EDITRESERVATION As String
    Private _TT_EDITWAITINGLISTENTRY As String
    Private _TT_ELAPSEDTIME As String
    Private _TT_EMAIL As String
    Private _TT_EMAILMESSAGEBODY As String
    Private _TT_EMAILMESSAGESUBJECT As String
    Private _TT_EMPLOYEE As String
    Private _TT_EMPLOYEEBANKING As String
    Private _TT_EMPLOYEECLOCKIN As String
    Private _TT_EMPLOYEESTATUS As String
    Private _TT_ENABLED As String
    Private _TT_ENDDATE As String
    Private _TT_ENDOFDAY As String
    Private _TT_ENDOFDAYCONFIRMATION As String
    Private _TT_ENDOFDAYDISABLED As String
    Private _TT_ENDOFDAYNOTE As String
    Private _TT_ENDSHIFT As String
    Private _TT_ENDSHIFTDRIVERMESSAGE As String
    Private _TT_ENDSHIFTLOG As String
    Private _TT_ENDSHIFTSERVERMESSAGE As String
    Private _TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER As String
    Private _TT_ENTERANYPARTOFTHEITEMNAME As String
    Private _TT_ENTERAPASSWORD As String
    Private _TT_ENTERAUSERNAME As String
    Private _TT_ENTERCASHTIPSRECEIVED As String
    Private _TT_ENTERNAME As String
    Private _TT_ENTERTHEAMOUNT As String
    Private _TT_ENTERTHEAMOUNTLESSGRATUITY As String
    Private _TT_ENTERTHEAMOUNTTENDERED As String
    Private _TT_ENTERTHEAMOUNTTENDEREDIN As String
    Private _TT_ENTERTHEBADGEID As String
    Private _TT_ENTERTHEBARTABNAME As String
    Private _TT_ENTERTHECARDNUMBER As String
    Private _TT_ENTERTHECERTIFICATEAMOUNT As String
    Private _TT_ENTERTHECHECKAMOUNT As String
    Private _TT_ENTERTHECHECKID As String
    Private _TT_ENTERTHECOINSTOTAL As String
    Private _TT_ENTERTHECURRENCYTOTAL As String
    Private _TT_ENTERTHECUSTOMERNAME As String
    Private _TT_ENTERTHEEXIRATIONDATE As String
    Private _TT_ENTERTHEGIFTCARDAMOUNT As String
    Private _TT_ENTERTHEGIFTCARDIDORSWIPETHECARD As String
    Private _TT_ENTERTHEGIFTCARDNUMBER As String
    Private _TT_ENTERTHEGIFTCERTIFICATEAMOUNT As String
    Private _TT_ENTERTHEGIFTCERTIFICATEID As String
    Private _TT_ENTERTHEGRATUITY As String
    Private _TT_ENTERTHEGRATUITYAMOUNT As String
    Private _TT_ENTERTHEITEMNAME As String
    ''' <summary>
    ''' Mixed case inside a name, such as LoyaltyCardId here and TransactionId in
    ''' _TT_ENTERTHETransactionId, is ignored by Visual Basic, so the all-capitals spelling names
    ''' the same field. _TT_ENTERTHETransactionId and _TT_TransactionId remain two separate fields
    ''' because their letters differ.
    ''' </summary>
    Private _TT_ENTERTHELoyaltyCardIdORSWIPETHECARD As String
    Private _TT_ENTERTHEMESSAGE As String
    Private _TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK As String
    Private _TT_ENTERTHENUMBEROFADULTS As String
    Private _TT_ENTERTHENUMBEROFCHILDREN As String
    Private _TT_ENTERTHENUMBEROFGUESTS As String
    Private _TT_ENTERTHEORDERNOTES As String
    Private _TT_ENTERTHEORDERNUMBER As String
    Private _TT_ENTERTHEPAGERID As String
    Private _TT_ENTERTHEPAYMENTAMOUNT As String
    Private _TT_ENTERTHEPERCENTAGE As String
    Private _TT_ENTERTHEPHONENUMBER As String
    Private _TT_ENTERTHEPRICE As String
    Private _TT_ENTERTHEPRICEFOR As String
    Private _TT_ENTERTHEPRICEFOREACHITEM As String
    Private _TT_ENTERTHEREFERENCENUMBER As String
    Private _TT_ENTERTHEROOMNUMBER As String
    Private _TT_ENTERTHETransactionId As String
    Private _TT_ENTERTHEVOICEAUTHORIZATIONCODE As String
    Private _TT_ENTERTHEWEBORDERREADYTIME As String
    Private _TT_ENTERTHEWEBORDERSTATUS As String
    Private _TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE As String
    Private _TT_ENTERYOURPASSWORD As String
    Private _TT_ENTERYOURUSERNAME As String
    Private _TT_ERROR As String
    Private _TT_ERRORSAVINGORDER As String
    Private _TT_EVALMSG As String
    Private _TT_EVENTPRICING As String
    Private _TT_EVENTPRICINGNONESELECTEDTEXT As String
    Private _TT_EVERYONE As String
    Private _TT_EXACTCHANGE As String
    Private _TT_EXCLUDEDISCOUNTS As String
    Private _TT_EXISTINGORDERUPDATE As String
    Private _TT_EXITDESIGNER As String
    Private _TT_EXPIRED As String
    Private _TT_EXPIRES As String
    Private _TT_EXTENSION As String
    Private _TT_FAVORITES As String
    Private _TT_FILTERBYNAMEADDRESSORPHONE As String
    Private _TT_FINGERPRINT As String
    Private _TT_FINISHED As String
    Private _TT_FIRSTNAME As String
    Private _TT_FIRSTORDER As String
    Private _TT_FIXEDAMOUNT As String
    Private _TT_FIXEDDISCOUNT As String
    Private _TT_FIXEDDISCOUNTS As String
    Private _TT_FOCUSTHEQRCODEANDTOUCH As String
    Private _TT_FOREIGNCURRENCYTRANSACTION As String
    Private _TT_FOREIGNEXCHANGETRANSACTION As String
    Private _TT_FREE As String
    Private _TT_GETFOLIOS As String
    Private _TT_GETRESERVATIONS As String
    Private _TT_GIFTCARD As String
    Private _TT_GIFTCARDCASHOUT As String
    Private _TT_GIFTCARDRETURN As String
    Private _TT_GIFTCARDS As String
    Private _TT_GIFTCARDSERVICE As String
    Private _TT_GIFTCARDSTATUS As String
    Private _TT_GIFTCARDTRANSACTION As String
    Private _TT_GIFTCERTIFICATE As String
    Private _TT_GIFTCERTIFICATES As String
    Private _TT_GRANDTOTAL As String
    Private _TT_GRATUITIES As String
    Private _TT_GRATUITY As String
    Private _TT_GRATUITYDETAILS As String
    Private _TT_GUEST As String
    ''' <summary>
    ''' _TT_GUESTCHECK2 to _TT_GUESTCHECK5 are four separate fields, not an array, so a number
    ''' cannot index them. Code that reaches one by number has to branch on the number itself. For
    ''' example, Select Case n with Case 3 reads _TT_GUESTCHECK3.
    ''' </summary>
    Private _TT_GUESTCHECK2 As String
    Private _TT_GUESTCHECK3 As String
    Private _TT_GUESTCHECK4 As String
    Private _TT_GUESTCHECK5 As String
    Private _TT_GUESTNAME As String
    Private _TT_GUESTS As String
    Private _TT_HELP As String
    Private _TT_HIDE As String
    Private _TT_HIDEBUTTON As String
    Private _TT_HOLDALL As String
    Private _TT_HOLDITEM As String
    Private _TT_HOT As String
    Private _TT_HOUR As String
    Private _TT_HOURS As String
    Private _TT_HOURSWORKED As String
    Private _TT_IAGREETOCHARGETHEABOVETOTAL As String
    Private _TT_IMAGEONLY As String
    Private _TT_IN As String
    Private _TT_INCLUDETAX As String
    Private _TT_INCOMINGCALL As String
    Private _TT_INFO As String
    Private _TT_INSTALLATIONID As String
    Private _TT_INSUFFICIENTQUANTITY As String
    Private _TT_INUSE As String
    Private _TT_INVALID As String
    Private _TT_INVALIDADDRESS As String
    Private _TT_INVALIDPHONE As String
    Private _TT_INVALIDPLU As String
    Private _TT_INVENTORY As String
    Private _TT_INVENTORYCOUNT As String
    Private _TT_INVENTORYSHRINKAGE As String
    Private _TT_INVENTORYISRECALCULATED As String
    Private _TT_INVENTORYUSAGE As String
    Private _TT_ISSUED As String
    Private _TT_ITEMNAME As String
    Private _TT_ITEMNAMECONTAINS As String
    Private _TT_ITEMNOTES As String
    Private _TT_ITEMOUTOFSTOCK As String
    Private _TT_ITEMPLUSTARTSWITH As String
    Private _TT_ITEMPRICE As String
    Private _TT_ITEMQUANTITYERROR As String
    Private _TT_ITEMSALESREPORT As String
    Private _TT_ITEMSKUSTARTSWITH As String
    Private _TT_JOBTYPE As String
    ''' <summary>
    ''' _TT_KEYBOARD_ENTRY and _TT_KEYEDENTRY have different letters, not just an underscore between
    ''' them, so they are two unrelated names. _TT_MANUALENTRY is a third, separate text.
    ''' </summary>
    Private _TT_KEYBOARD_ENTRY As String
    Private _TT_KEYEDENTRY As String
    Private _TT_LANDLINE As String
    Private _TT_LASTBARCODESCANNED As String
    Private _TT_LASTENDOFDAY As String
    Private _TT_LASTNAME As String
    Private _TT_LASTORDER As String
    Private _TT_LASTRESET As String
    Private _TT_LASTUPDATED As String
    Private _TT_LASTUSED As String
    Private _TT_LATE As String
    ''' <summary>
    ''' _TT_Later and _TT_Now are ordinary String fields, and their mixed case has no effect.
    ''' Because of the _TT_ prefix, _TT_Now is a different identifier from the Now property of
    ''' Visual Basic's DateAndTime module and never returns the current time.
    ''' </summary>
    Private _TT_Later As String
    Private _TT_LEFTONTAB As String
    Private _TT_LICENSE As String
    Private _TT_LICENSESTATUS As String
    Private _TT_LIGHTBACKGROUND As String
    Private _TT_LIMIT As String
    Private _TT_LINEITEMDISCOUNT As String
    Private _TT_LINEITEMDISCOUNTS As String
    Private _TT_LOCATE As String
    Private _TT_LOCATIONNAME As String
    Private _TT_LOG As String
    Private _TT_LOGIN As String
    Private _TT_LOGINID As String
    Private _TT_LOGOUT As String
    Private _TT_LOGOUTCONFIRMATION As String
    Private _TT_LOOKUP As String
    Private _TT_LOWINVENTORYACTUAL As String
    Private _TT_LOWINVENTORYESTIMATE As String
    Private _TT_LOYALTY As String
    Private _TT_LOYALTYCARD As String
    Private _TT_LOYALTYCARDOUTOFFUNDS As String
    Private _TT_LOYALTYCARDSUMMARY As String
    Private _TT_MANAGER As String
    Private _TT_MANAGETABLES As String
    Private _TT_MANDATORYGRATUITIES As String
    Private _TT_MANDATORYMODIFIERNOTSELECTED As String
    Private _TT_MANDATORYTIPS As String
    Private _TT_MANUALCARDENTRY As String
    Private _TT_MANUALCREDITCARDENTRY As String
    Private _TT_MANUALENTRY As String
    Private _TT_MANUALWEIGHTENTRY As String
    Private _TT_MAP As String
    Private _TT_MAXIMUMAMOUNT As String
    Private _TT_MENUITEMCOUNTERS As String
    Private _TT_MENUITEMCOUNTERSDESCRIPTION As String
    Private _TT_MESSAGE As String
    Private _TT_MESSAGES As String
    Private _TT_MINIMUMAGEREQUIRED As String
    Private _TT_MINIMUMCASHTIPSDECLARATION As String
    Private _TT_MINIMUMGUESTS As String
    Private _TT_MINIMUMPHONENUMBERLENGTH As String
    Private _TT_MINIMUMTIPSDECLARATION As String
    Private _TT_MINIREPORTS As String
    Private _TT_MINUTES As String
    Private _TT_MISC As String
    Private _TT_MISCITEM As String
    Private _TT_MISCMODIFIER As String
    Private _TT_MOBILEDEVICES As String
    Private _TT_MOBILEPHONE As String
    Private _TT_MODERATE As String
    Private _TT_MODIFIER As String
    ''' <summary>
    ''' _TT_My is one complete identifier, and the _TT_ prefix keeps it apart from Visual Basic's My
    ''' namespace. It is a separate field from _TT_MYORDERS.
    ''' </summary>
    Private _TT_My As String
    Private _TT_MYORDERS As String
    Private _TT_NAME As String
    ''' <summary>
    ''' _TT_NAME and _TT_NAME_CONTAINS are separate fields, and _TT_ITEMNAMECONTAINS is a third one.
    ''' The underscore between NAME and CONTAINS is part of this name, so a reference has to include
    ''' it.
    ''' </summary>
    Private _TT_NAME_CONTAINS As String
    Private _TT_NAMEORADDRESS As String
    Private _TT_NEVER As String
    Private _TT_NEW As String
    Private _TT_NEWADDRESS As String
    Private _TT_NEWADDRESSCONFIRM As String
    Private _TT_NEWCUSTOMER As String
    Private _TT_NEWCUSTOMERLOCATION As String
    Private _TT_NEWDELIVERY As String
    Private _TT_NEWITEM As String
    Private _TT_NEWMESSAGE As String
    Private _TT_NEWORDER As String
    Private _TT_NEWORDERASSIGNLOYALTYCARD As String
    Private _TT_NEWORDERBUTTONS As String
    Private _TT_NEWORDERBUTTONSBACKGROUND As String
    Private _TT_NEWQUANTITY As String
    Private _TT_NEWRESERVATION As String
    Private _TT_NEWWAITINGLISTENTRY As String
    Private _TT_NEXT As String
    Private _TT_NO As String
    Private _TT_NOBALANCEDUE As String
    Private _TT_NOCHANGEDUE As String
    Private _TT_NOCUSTOMERASSIGNED As String
    Private _TT_NODEVICEHISTORYFOUND As String
    Private _TT_NOJOBSASSIGNED As String
    Private _TT_NOLINEITEMDISCOUNTSETFOR As String
    Private _TT_NOLOYALTYCARD As String
    Private _TT_NONCASHGRATUITIES As String
    Private _TT_NONCASHTIPS As String
    Private _TT_NONCASHTIPSDETAIL As String
    Private _TT_NONCASHTIPSREPORT As String
    Private _TT_NORECEIPT As String
    Private _TT_NORECORDS As String
    Private _TT_NOREGISTEREDDEVICESDEFINED As String
    Private _TT_NOREWARDSCARD As String
    Private _TT_NOSALE As String
    Private _TT_NOSHOW As String
    Private _TT_NOTCLOCKEDIN As String
    Private _TT_NOTE As String
    Private _TT_NOTES As String
    Private _TT_NOTIP As String
    Private _TT_NOTIPADDED As String
    Private _TT_NOTVOIDSALEPRESSADDBUTTON As String
    Private _TT_Now As String
    Private _TT_NUMBER As String
    Private _TT_OCCASION As String
    ''' <summary>
    ''' Short keys such as _TT_OF, _TT_AT, _TT_TO and _TT_IN are ordinary fields. If code joins them
    ''' into a phrase with &amp;, an unassigned one simply drops out. Example: "1 " &amp; _TT_OF
    ''' &amp; " 3" gives "1  3", with two spaces, while _TT_OF is Nothing.
    ''' </summary>
    Private _TT_OF As String
    Private _TT_OK As String
    Private _TT_ONETIMEDISCOUNT As String
    Private _TT_ONETIMEPRICECHANGEFOR As String
    Private _TT_OPEN As String
    Private _TT_OPENDELIVERIES As String
    Private _TT_OPENORDER As String
    Private _TT_OPENORDERS As String
    Private _TT_OPENORDERSCOUNT As String
    Private _TT_OPENORDERSTOTAL As String
    Private _TT_OPENPREAUTH As String
    Private _TT_OPENPREAUTHCOUNT As String
    Private _TT_OPENPREAUTHREPORT As String
    Private _TT_OPENPREAUTHS As String
    Private _TT_OPENTABS As String
    Private _TT_OPENTHECAMERAAPPANDSCANTHEQRCODE As String
    Private _TT_OPTIONS As String
    Private _TT_ORDER As String
    Private _TT_ORDERDETAILS As String
    Private _TT_ORDERENTRYSCREENFUNCTIONBUTTONS As String
    Private _TT_ORDERENTRYSCREENSETTINGS As String
    Private _TT_ORDERENTRYSCREENSETTLEBUTTONS As String
    Private _TT_ORDERENTRYSCREENSUBMITBUTTON As String
    Private _TT_ORDERHASTRANSACTIONS As String
    Private _TT_ORDERHISTORY As String
    Private _TT_ORDERID As String
    Private _TT_ORDERMANAGEMENT As String
    Private _TT_ORDERMODIFIEDATANOTHERSTATION As String
    Private _TT_ORDERNAME As String
    Private _TT_ORDERNO As String
    Private _TT_ORDERNOTES As String
    Private _TT_OrderNotFound As String
    Private _TT_ORDERNUMBER As String
    Private _TT_ORDEROPTIONS As String
    Private _TT_ORDERS As String
    Private _TT_ORDERSPLITINTO As String
    Private _TT_ORDERSTHISTRIP As String
    Private _TT_ORDERSTODAY As String
    Private _TT_ORDERSUMMARY As String
    Private _TT_ORDERTOTAL As String
    Private _TT_ORDERTRANSFERRED As String
    Private _TT_ORDERTYPE As String
    Private _TT_ORDERTYPES As String
    Private _TT_ORDERVOIDS As String
    Private _TT_ORIGINALQUANTITY As String
    Private _TT_OTHERSETTINGS As String
    ''' <summary>
    ''' _TT_Out and _TT_IN pair only by name. Case is ignored, so _TT_OUT resolves here, and each of
    ''' the two is assigned separately.
    ''' </summary>
    Private _TT_Out As String
    Private _TT_OVERBARTABLIMIT As String
    Private _TT_OVERRIDEDUPLICATETRANSACTION As String
    Private _TT_PAGER As String
    Private _TT_PAID As String
    Private _TT_PASSWORD As String
    Private _TT_PAYATDELIVERY As String
    Private _TT_PAYATPICKUP As String
    Private _TT_PAYMENT As String
    Private _TT_PAYMENTAMOUNT As String
    Private _TT_PAYMENTMETHOD As String
    Private _TT_PAYOUT As String
    Private _TT_PAYOUTNOTE As String
    Private _TT_PCNAME As String
    Private _TT_PERCENT As String
    Private _TT_PERCENTAGE As String
    Private _TT_PERCENTAGEDISCOUNT As String
    Private _TT_PHONE As String
    Private _TT_PHONENUMBER As String
    Private _TT_PHONENUMBERBLOCKED As String
    Private _TT_PHONENUMBERERROR As String
    Private _TT_PICKONLYONE As String
    Private _TT_PINLOGIN As String
    Private _TT_PLEASEREPLYTOCONFIRMYOURRESERVATION As String
    Private _TT_PLEASEWAIT As String
    Private _TT_PM As String
    Private _TT_POSITIONPIXELS As String
    Private _TT_POSSTATION As String
    Private _TT_POSSTATIONID As String
    Private _TT_POSTALCODE As String
    Private _TT_PRACTICEMODE As String
    Private _TT_PRACTICEMODEDISABLED As String
    Private _TT_PRACTICEMODEENABLED As String
    Private _TT_PREAUTH As String
    Private _TT_PREAUTHORIZECARD As String
    Private _TT_PREAUTHTRANSACTIONALREADYCAPTURED As String
    Private _TT_PREFERREDSECTION As String
    Private _TT_PREP As String
    Private _TT_PREPPRINTER As String
    Private _TT_PREPPRINTEROVERRIDEMESSAGE As String
    Private _TT_PREPPRINTERS As String
    Private _TT_PREPTICKETS As String
    Private _TT_PRESSABUTTONTOCHANGETHECOLOR As String
    Private _TT_PRESSSUBMITTOSPLITTHEORDER As String
    Private _TT_PRESSTHEBUTTONTORESETTHECASHDRAWER As String
    Private _TT_PRESSTHEBUTTONTORUNTHEENDOFDAY As String
    Private _TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST As String
    Private _TT_PRESSTOCHANGE As String
    Private _TT_PRESSTOCHANGEORDERTYPE As String
    Private _TT_PRESSTOSELECT As String
    Private _TT_PREVIOUSSTARTAMOUNT As String
    Private _TT_PREVIOUSVALUE As String
    Private _TT_PRICE As String
    Private _TT_PRICECHANGE As String
    Private _TT_PRICECHANGES As String
    Private _TT_PRINT As String
    Private _TT_PRINTCONFIRMATION As String
    Private _TT_PRINTERS As String
    Private _TT_PRINTFISCALTICKET As String
    Private _TT_PRINTRECEIPT As String
    Private _TT_PRINTSIGNATURESLIP As String
    Private _TT_PRINTSTATUS As String
    Private _TT_PRINTSUMMARY As String
    Private _TT_PROCESSINGFEEMESSAGE As String
    Private _TT_PROCESSTRANSACTION As String
    Private _TT_PURCHASEDFROM As String
    Private _TT_QRCODE As String
    Private _TT_QUANTITY As String
    Private _TT_RATE As String
    Private _TT_READYTIME As String
    Private _TT_REASON As String
    Private _TT_REBOOTWINDOWS As String
    Private _TT_RECALL As String
    Private _TT_RECALLORDER As String
    Private _TT_RECEIPT As String
    Private _TT_RECEIPTPRINTER As String
    Private _TT_RECEIVED As String
    Private _TT_RECEIVEINVENTORY As String
    Private _TT_RECENTCALLS As String
    Private _TT_RECIPES As String
    Private _TT_RECIPIENT As String
    Private _TT_REDEEMED As String
    Private _TT_REDEMPTIONHISTORY As String
    Private _TT_REFRESH As String
    Private _TT_REFUND As String
    Private _TT_REFUNDCONFIRMATION As String
    Private _TT_REFUNDCONFIRMATIONMESSAGE As String
    Private _TT_REFUNDS As String
    Private _TT_REGION As String
    Private _TT_REGISTEREDDEVICES As String
    Private _TT_REGULARMENU As String
    Private _TT_REGULARPRICE As String
    Private _TT_REMAINING As String
    Private _TT_REMAININGAMOUNT As String
    Private _TT_REMAININGBALANCE As String
    Private _TT_REMOVEFROMLIST As String
    Private _TT_REMOVEITEM As String
    Private _TT_REORDER As String
    Private _TT_REPORTS As String
    Private _TT_REPRINTPREP As String
    Private _TT_REQUIRED As String
    Private _TT_RESERVATIONDATE As String
    Private _TT_RESERVATIONID As String
    Private _TT_RESERVATIONS As String
    Private _TT_RESERVATIONSENDDATE As String
    Private _TT_RESERVATIONSSTARTDATE As String
    Private _TT_RESETCASHDRAWER As String
    Private _TT_RESETDRAWER As String
    Private _TT_RESETREQUIRED As String
    Private _TT_RESETTODEFAULTCOLORS As String
    Private _TT_RETAIL As String
    Private _TT_RETAILINVENTORYVERIFICATION As String
    Private _TT_RETAILITEMS As String
    Private _TT_RETRIEVINGFOLIOS As String
    Private _TT_RETURNTOINVENTORY As String
    Private _TT_RETURNTOINVENTORYMESSAGE As String
    Private _TT_RETURNTOORDER As String
    Private _TT_REWARDS As String
    Private _TT_REWARDSAPPSCANTHEQRCODE As String
    Private _TT_REWARDSCARD As String
    Private _TT_ROOM As String
    Private _TT_ROOMCHARGE As String
    Private _TT_ROOMNAME As String
    Private _TT_ROOMSETTINGS As String
    Private _TT_ROUTE As String
    Private _TT_RUNENDOFDAY As String
    Private _TT_SALE As String
    Private _TT_SALESTODATE As String
    Private _TT_SALESTOTAL As String
    Private _TT_SAVE As String
    Private _TT_SAVEANDDONOTSHOWAGAIN As String
    Private _TT_SAVEANYWAYOVERWRITECHANGES As String
    Private _TT_SAVECHANGES As String
    Private _TT_SAVENOTES As String
    Private _TT_SAVEPAYMENT As String
    Private _TT_SCALEWEIGHT As String
    Private _TT_SCANTHEBARCODEORENTERTHEORDERNUMBER As String
    Private _TT_SCANTHEEMPLOYEEBADGE As String
    Private _TT_SCHEDULE As String
    Private _TT_SCHEDULED As String
    Private _TT_SEARCH As String
    Private _TT_SEARCHBYITEM As String
    Private _TT_SEARCHBYNAME As String
    Private _TT_SEARCHBYORDERNUMBER As String
    Private _TT_SEARCHBYPLU As String
    Private _TT_SEARCHBYSKU As String
    Private _TT_SEARCHMENUITEMS As String
    Private _TT_SEARCHRESULTSCLEARED As String
    Private _TT_SEATED As String
    Private _TT_SELECTABEVERAGEFOREACHGUEST As String
    Private _TT_SELECTACALLER As String
    Private _TT_SELECTACASHDRAWER As String
    Private _TT_SELECTACOLOR As String
    Private _TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY As String
    Private _TT_SELECTADISCOUNT As String
    Private _TT_SELECTAMOUNT As String
    Private _TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW As String
    Private _TT_SELECTASTORE As String
    Private _TT_SELECTAUNIQUESTATIONID As String
    Private _TT_SELECTAUNIQUETABLETID As String
    Private _TT_SELECTEDDATE As String
    Private _TT_SELECTMODIFIERSFOR As String
    Private _TT_SELECTTHEACCOUNTLIMIT As String
    Private _TT_SELECTTHEBIRTHDAY As String
    Private _TT_SELECTTHECASHDRAWER As String
    Private _TT_SELECTTHECATEGORY As String
    Private _TT_SELECTTHECURRENCY As String
    Private _TT_SELECTTHECUSTOMER As String
    Private _TT_SELECTTHECUSTOMERACCOUNT As String
    Private _TT_SELECTTHEDRAWERTOADDANEWCASHDROP As String
    Private _TT_SELECTTHEDRIVER As String
    Private _TT_SELECTTHEDRIVERTOTRANSFERORDER As String
    Private _TT_SELECTTHEFOLIO As String
    Private _TT_SELECTTHEJOBTYPETOCLOCKIN As String
    Private _TT_SELECTTHELOOKUPMETHOD As String
    Private _TT_SELECTTHEMENUCATEGORY As String
    Private _TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER As String
    ''' <summary>
    ''' _TT_SELECTTHENUMBEROFTIMESTOSPLIT and _TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER are separate
    ''' fields, and the first name is a prefix of the second. Check the full name when referring to
    ''' either, since the shorter one also compiles and reads a different text.
    ''' </summary>
    Private _TT_SELECTTHENUMBEROFTIMESTOSPLIT As String
    Private _TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER As String
    Private _TT_SELECTTHEORDER As String
    Private _TT_SELECTTHEORDERSTOCOMBINE As String
    Private _TT_SELECTTHEORDERTYPE As String
    Private _TT_SELECTTHEPAYMENTMETHOD As String
    Private _TT_SELECTTHEREASON As String
    ''' <summary>
    ''' _TT_SelectTheReasonToVoidOrder, _TT_SELECTTHEREASON and _TT_SELECTTHEVOIDREASON are three
    ''' separate fields with overlapping names. The mixed case of the first has no effect, so
    ''' _TT_SELECTTHEREASONTOVOIDORDER resolves here.
    ''' </summary>
    Private _TT_SelectTheReasonToVoidOrder As String
    Private _TT_SELECTTHERECIPE As String
    Private _TT_SELECTTHERECIPIENT As String
    Private _TT_SELECTTHEREFUNDMETHOD As String
    Private _TT_SELECTTHERESERVATION As String
    ''' <summary>
    ''' _TT_SELECTTHESERVERTOTRANSFER, _TT_SELECTTHESERVERTOTRANSFERORDER and
    ''' _TT_SELECTTHESERVERTOTRANSFERTHEORDER differ only in their endings. Each is assigned and
    ''' read on its own, so setting one leaves the other two Nothing.
    ''' </summary>
    Private _TT_SELECTTHESERVERTOTRANSFER As String
    Private _TT_SELECTTHESERVERTOTRANSFERORDER As String
    Private _TT_SELECTTHESERVERTOTRANSFERTHEORDER As String
    Private _TT_SELECTTHESPLITMETHOD As String
    Private _TT_SELECTTHESTATIONID As String
    Private _TT_SELECTTHETABLE As String
    Private _TT_SELECTTHETABLESTATUSFORORDER As String
    Private _TT_SELECTTHETABLETID As String
    Private _TT_SELECTTHETIME As String
    Private _TT_SELECTTHEVERIFICATIONMETHOD As String
    Private _TT_SELECTTHEVOIDREASON As String
    Private _TT_SELECTTODAYWEATHER As String
    Private _TT_SENDEMAIL As String
    Private _TT_SENDER As String
    Private _TT_SENDMESSAGE As String
    Private _TT_SENDOUT As String
    Private _TT_SENDRECEIPTTOMOBILEPHONE As String
    Private _TT_SENDSMS As String
    Private _TT_SENDTOPREP As String
    Private _TT_SERIALNUMBER As String
    Private _TT_SERIALNUMBERLOOKUP As String
    Private _TT_SERVER As String
    Private _TT_SERVERBANK As String
    Private _TT_SERVERLIABILITIES As String
    Private _TT_SERVERSALESREPORT As String
    Private _TT_SETORDERSTARTTIME As String
    Private _TT_SETRESERVATIONDATE As String
    Private _TT_SETTINGS As String
    Private _TT_SETTLE As String
    Private _TT_SETTLEBUTTONVISIBLE As String
    Private _TT_SETTLECASH As String
    Private _TT_SETTLECREDIT As String
    Private _TT_SETTLED As String
    Private _TT_SETTLEDORDERSCOUNT As String
    Private _TT_SETTLEDORDERSTOTAL As String
    Private _TT_SETTLEORDER As String
    Private _TT_SETTLEORDERCONFIRMATION As String
    Private _TT_SETTLEORDERCONFIRMATIONMESSAGE As String
    Private _TT_SETTLEVOIDORTRANSFER As String
    Private _TT_SHORTCUTS As String
    Private _TT_SHOWALL As String
    Private _TT_SHOWEDITCONTROLS As String
    Private _TT_SHOWGRID As String
    Private _TT_SHOWMODIFIERS As String
    Private _TT_SHOWNAME As String
    Private _TT_SHUTDOWN As String
    Private _TT_SHUTDOWNCONFIRMATION As String
    Private _TT_SHUTDOWNPOS As String
    Private _TT_SHUTDOWNWINDOWS As String
    Private _TT_SIGNATURE As String
    Private _TT_SIGNATUREIMAGE As String
    Private _TT_SIGNATURESLIP As String
    Private _TT_SIGNUP As String
    Private _TT_SMS As String
    Private _TT_SOLDBY As String
    Private _TT_SORT As String
    Private _TT_SPECIALPRICE As String
    Private _TT_SPLIT As String
    Private _TT_SPLITBYGUEST As String
    Private _TT_SPLITBYITEM As String
    Private _TT_SPLITEVEN As String
    Private _TT_SPLITORDERBYGUESTCONFIRMATION As String
    Private _TT_SPLITORDERBYITEM As String
    Private _TT_STARTAMOUNT As String
    Private _TT_STARTAUTOMATICALLYWITHWINDOWS As String
    Private _TT_STARTDATE As String
    Private _TT_STARTED As String
    Private _TT_STARTEDBY As String
    Private _TT_STARTNEW As String
    Private _TT_STARTNEWBARTAB As String
    Private _TT_STARTNEWORDER As String
    Private _TT_STARTNOW As String
    Private _TT_STARTOVER As String
    Private _TT_STARTTAB As String
    Private _TT_STARTTIME As String
    Private _TT_STAT As String
    Private _TT_STATIONID As String
    Private _TT_STATUS As String
    Private _TT_STOPTIMER As String
    Private _TT_STOPTIMERCANNOTRESTART As String
    Private _TT_STOPTIMERCONFIRMATION As String
    Private _TT_STOPTIMERS As String
    Private _TT_STREET As String
    Private _TT_STREETNUMBER As String
    Private _TT_SUBHEADER As String
    Private _TT_SUBJECT As String
    Private _TT_SUBMIT As String
    Private _TT_SUBMITANDSETTLE As String
    Private _TT_SUBMITONLY As String
    Private _TT_SUBMITORDERERROR As String
    Private _TT_SUBMITSERIALNUMBERREQUEST As String
    Private _TT_SUBSIDYAMOUNT As String
    Private _TT_SUBTOTAL As String
    Private _TT_SUMMARY As String
    Private _TT_SURCHARGE As String
    Private _TT_SURCHARGEDETAILS As String
    Private _TT_SURCHARGES As String
    ''' <summary>
    ''' _TT_SWIPE_CARD and _TT_SWIPECARD are separate fields that hold separate texts. The
    ''' underscore is the only difference between their names, so keep it when renaming either one.
    ''' </summary>
    Private _TT_SWIPE_CARD As String
    Private _TT_SWIPECARD As String
    Private _TT_SWIPECARDSTARTTRANSACTION As String
    Private _TT_SWIPED As String
    Private _TT_SWIPETHECARD As String
    Private _TT_SWIPETHECARDORENTERTHECARDNUMBER As String
    Private _TT_SWIPETHELOYALTYCARDORENTERTHENUMBER As String
    Private _TT_SYSTEM As String
    Private _TT_TAB As String
    Private _TT_TABLE As String
    Private _TT_TABLENAME As String
    Private _TT_TABLENOTINUSEMESSAGE As String
    Private _TT_TABLES As String
    Private _TT_TABLESETTINGS As String
    Private _TT_TABLESTATUS As String
    Private _TT_TABLETID As String
    Private _TT_TABLETSETTINGS As String
    Private _TT_TABS As String
    Private _TT_TAX As String
    Private _TT_TAXABLE As String
    Private _TT_TAXEXEMPT As String
    Private _TT_TAXRATE As String
    Private _TT_TAXSTATUS As String
    Private _TT_THEME As String
    ''' <summary>
    ''' Long mixed-case names such as this one match their all-capitals spelling. A reference in
    ''' capitals letters resolves to this field, which stays Nothing until assigned like the rest.
    ''' </summary>
    Private _TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen As String
    Private _TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST As String
    Private _TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM As String
    Private _TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO As String
    ''' <summary>
    ''' _TT_Time is a String field, and _TT_TIME in capitals resolves here. It is separate from
    ''' _TT_ELAPSEDTIME, _TT_STARTTIME and _TT_READYTIME, each of which holds its own text.
    ''' </summary>
    Private _TT_Time As String
    Private _TT_TIMEARRIVED As String
    Private _TT_TIMECARD As String
    Private _TT_TIMECLOCK As String
    Private _TT_TIMESHEETACTIVITY As String
    Private _TT_TIMESTARTED As String
    Private _TT_TIPABLESALES As String
    Private _TT_TIPABLESALESSUMMARY As String
    Private _TT_TIPSEXCLUDEDMESSAGE As String
    Private _TT_TIPSPERCENTAGE As String
    Private _TT_TITLEBARFOREGROUND As String
    Private _TT_TO As String
    Private _TT_TOTAL As String
    Private _TT_TOTALAMOUNT As String
    Private _TT_TOTALINCLUDINGGRATUITY As String
    Private _TT_TOTALSALES As String
    Private _TT_TOTALSPENT As String
    Private _TT_TRACKDATA As String
    Private _TT_TRANSACTION As String
    ''' <summary>
    ''' Keep the underscore after TRANSACTION when referring to this field, because
    ''' _TT_TRANSACTIONERROR is a different identifier.
    ''' </summary>
    Private _TT_TRANSACTION_ERROR As String
    ''' <summary>
    ''' These two fields are told apart only by the underscore after TRANSACTION. Visual Basic
    ''' ignores letter case in names, so underscores and letters are the only things that separate
    ''' near-duplicate keys in this region.
    ''' </summary>
    Private _TT_TRANSACTION_SUCCESSFUL As String
    Private _TT_TRANSACTIONAMOUNT As String
    Private _TT_TRANSACTIONBUTTONS As String
    Private _TT_TRANSACTIONBUTTONSBACKGROUND As String
    Private _TT_TRANSACTIONCOMPLETE As String
    Private _TT_TRANSACTIONDETAILS As String
    Private _TT_TRANSACTIONHISTORY As String
    Private _TT_TransactionId As String
    Private _TT_TRANSACTIONINPROGRESS As String
    Private _TT_TRANSACTIONLOG As String
    Private _TT_TRANSACTIONLOGTHISPOSONLY As String
    Private _TT_TRANSACTIONRESULTS As String
    Private _TT_TRANSACTIONS As String
    ''' <summary>
    ''' Unlike its neighbours, _TT_TRANSACTIONS_PROCESSED_USING keeps underscores between all of its
    ''' words. Each underscore is part of the name, so a reference must spell every one.
    ''' </summary>
    Private _TT_TRANSACTIONS_PROCESSED_USING As String
    Private _TT_TRANSACTIONSAVED As String
    Private _TT_TRANSACTIONSCOUNT As String
    ''' <summary>
    ''' This differs from _TT_TRANSACTION_SUCCESSFUL only by the missing underscore. Adding one
    ''' here, or removing the one there, makes a duplicate declaration that will not compile.
    ''' </summary>
    Private _TT_TRANSACTIONSUCCESSFUL As String
    Private _TT_TRANSACTIONTYPE As String
    Private _TT_TRANSFER As String
    Private _TT_TRANSFERDRIVER As String
    Private _TT_TRANSFERSERVER As String
    Private _TT_TRYAGAIN As String
    Private _TT_TURNOFFAUTOMATICSTARTUP As String
    Private _TT_TURNOFFPRACTICEMODE As String
    Private _TT_TURNONAUTOMATICSTARTUP As String
    Private _TT_TURNONPRACTICEMODE As String
    Private _TT_TYPE As String
    Private _TT_UNBLOCK As String
    Private _TT_UNDOCHANGES As String
    Private _TT_UNDOCHECKIN As String
    Private _TT_UNDOCOMPITEM As String
    Private _TT_UNDOREFUND As String
    Private _TT_UNDOREMOVEITEM As String
    Private _TT_UNDOSPLIT As String
    Private _TT_UNREAD As String
    Private _TT_UPDATE As String
    Private _TT_UPDATEORDER As String
    Private _TT_UPDATERESERVATION As String
    Private _TT_UPDATEROOM As String
    Private _TT_UPDATESTATUS As String
    Private _TT_UPDATEWEBSITE As String
    Private _TT_UPTO As String
    Private _TT_USEALTERNATEADDRESS As String
    Private _TT_USEPRIMARYADDRESS As String
    Private _TT_USER As String
    ''' <summary>
    ''' _TT_UserId and _TT_USERNAME are separate texts, and neither is linked to _CurrentUser.
    ''' Setting the signed-in user does not fill these fields.
    ''' </summary>
    Private _TT_UserId As String
    Private _TT_USERNAME As String
    Private _TT_VERIFYANDSAVECARDINFO As String
    Private _TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN As String
    Private _TT_VERYCOLD As String
    Private _TT_VERYHOT As String
    Private _TT_VIEWORDER As String
    Private _TT_VIEWORDERS As String
    Private _TT_VOICEAUTH As String
    Private _TT_VOID As String
    Private _TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN As String
    Private _TT_VOIDDEPOSITCONFIRMATION As String
    Private _TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY As String
    Private _TT_VOIDORDER As String
    Private _TT_VOIDS As String
    Private _TT_VOIDSCOUNT As String
    Private _TT_VOIDSTOTAL As String
    Private _TT_VOIDTRANSACTION As String
    Private _TT_VOIDTRANSACTIONCONFIRMATION As String
    Private _TT_WAITINGFORDEVICE As String
    Private _TT_WAITINGFORSERVICE As String
    Private _TT_WAITINGLIST As String
    Private _TT_WAITTIME As String
    Private _TT_WALKEDOUT As String
    Private _TT_WARNING As String
    Private _TT_WARNINGTHISBARTABISPREAUTHORIZED As String
    ''' <summary>
    ''' The six _TT_WEATHERIMAGEDESCRIPTION fields, numbered 1 to 6, are separate Strings like the
    ''' _TT_GUESTCHECK ones. A number cannot index them, so choosing one by number needs a branch,
    ''' for example Case 4 reading _TT_WEATHERIMAGEDESCRIPTION4.
    ''' </summary>
    Private _TT_WEATHERIMAGEDESCRIPTION1 As String
    Private _TT_WEATHERIMAGEDESCRIPTION2 As String
    Private _TT_WEATHERIMAGEDESCRIPTION3 As String
    Private _TT_WEATHERIMAGEDESCRIPTION4 As String
    Private _TT_WEATHERIMAGEDESCRIPTION5 As String
    Private _TT_WEATHERIMAGEDESCRIPTION6 As String
    Private _TT_WEB As String
    Private _TT_WEBORDER As String
    Private _TT_WEBORDERSTATUS As String
    Private _TT_WEBORDERUPDATE As String
    Private _TT_WEBORDERUPDATEANDSENDSMS As String
    Private _TT_WEBSTATUS As String
    Private _TT_WELCOME As String
    Private _TT_WINDOWSNAME As String
    Private _TT_WINDOWSSTARTUP As String
    Private _TT_YES As String
    Private _TT_YOUARENOWCLOCKEDOUT As String
    Private _TT_YOURRESERVATION As String
    Private _TT_YOURTABLE As String
    Private _TT_YOURTABLEISREADY As String
    ''' <summary>
    ''' _TT_ZEROAUTH closes the alphabetical run. Like every field in the region, it stays Nothing
    ''' until something assigns it.
    ''' </summary>
    Private _TT_ZEROAUTH As String

    ''' <summary>
    ''' These three sit outside the alphabetical run above. Keep their names distinct from
    ''' _TT_MARKTHEORDERREADY and _TT_MARKTHEORDERREADYFORPICKUP, which are separate fields holding
    ''' separate texts.
    ''' </summary>
    Private _TT_ACCEPTORDER As String
    ''' <summary>
    ''' _TT_REJECTORDER is separate from _TT_SELECTTHEREASONTOREJECTTHEORDER earlier in the region,
    ''' and each is assigned on its own.
    ''' </summary>
    Private _TT_REJECTORDER As String
    ''' <summary>
    ''' The missing THE is the only thing keeping _TT_MARKORDERREADY apart from
    ''' _TT_MARKTHEORDERREADY. The two store separate texts, and either one can be Nothing while the
    ''' other is set.
    ''' </summary>
    Private _TT_MARKORDERREADY As String

#End Region

    ''' <summary>
    ''' An Integer starts at 0 and can never be Nothing. This field alone cannot tell "no language
    ''' chosen yet" apart from an id of 0, unlike the nullable entries in _LanguagesInUse.
    ''' </summary>
    Private _CurrentLanguageId As Integer
End Class
