' Defines one contract through which screens reach cached store data, load that data, print, run
' the SevenShifts calls and read translated screen texts. Most loaders return a bare Task, so data
' reaches callers through the settable list and settings properties, and they read those only
' after awaiting the load. The few methods with a Task(Of T) or Boolean result hand their data
' back directly instead. Every property is state shared by all code holding the same implementing
' object, and because nearly all of them are settable, any holder can replace a list or setting
' that others read. The long TT_ block holds one String per screen text, apart from the
' Translations list.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports HttpClientAPI

''' <summary>
''' This is the single contract for shared store data, screen texts, printing and scheduling sync.
''' Any member added here must be implemented by every class that implements this interface, or that
''' class no longer compiles.
''' </summary>
Public Interface IRepository
    ''' <summary>
    ''' This returns a bare Task with no result. Any texts it loads can only reach callers through
    ''' this object's properties, so await it before reading them.
    ''' </summary>
    Function UpdateTranslations(userLanguageId As Integer, forceUpdate As Boolean) As Task
        ''' <summary>
        ''' Held apart from the userLanguageId arguments of UpdateTranslations and
        ''' GetLocalTranslation, and nothing in this contract copies one into the other. A caller
        ''' switching language who wants both to agree passes the same id to the call and stores it
        ''' here, for example id 3 in both places. Otherwise the stored id and the loaded texts can
        ''' describe different languages.
        ''' </summary>
        Property CurrentLanguageId As Integer
    ''' <summary>
    ''' This is read-only, so consumers cannot swap the client; only the implementer decides which
    ''' instance is exposed. Its type is HttpClientAPI.Repository, not System.Net.Http.HttpClient.
    ''' </summary>
    ReadOnly Property HttpClient() As HttpClientAPI.Repository
    ''' <summary>
    ''' This is settable. Callers holding a reference to the old client keep using it after a new
    ''' one is assigned.
    ''' </summary>
    Property CloudServiceClient() As CloudClient.ClientLibrary
    ''' <summary>
    ''' Replacing these settings does not, through this contract, replace CloudServiceClient. A
    ''' caller that changes the settings and needs a client built from them must also assign a new
    ''' client. The value is a reference type and may be Nothing before setup.
    ''' </summary>
    Property CloudServiceSettings() As CloudServiceSettingsInfo
    ''' <summary>
    ''' List(Of T) raises no collection-change events. An in-place Add or Remove on this or any
    ''' other List property is not announced to bound views, so assigning a new list is the other
    ''' way to expose changed data.
    ''' </summary>
    Property StoreMessages() As List(Of StoreMessage)
    ''' <summary>
    ''' Kept apart from AgeVerificationValueList, which pairs descriptions with Integers for
    ''' pickers. The contract does not derive one from the other, so a change to this list is not
    ''' promised to appear in that one.
    ''' </summary>
    Property AgeVerificationMethods() As List(Of AgeVerificationMethod)
    ''' <summary>
    ''' These definitions and the TableStatusEnabled flag are independent members. Reading this list
    ''' says nothing about whether that flag is on, so code that depends on the feature reads the
    ''' flag as well.
    ''' </summary>
    Property TableStatusDefinitions() As List(Of TableStatusDefinition)
    ''' <summary>
    ''' A single settings object rather than a list. As a settable reference-type property it can be
    ''' Nothing until assigned, so readers check before dereferencing it.
    ''' </summary>
    Property RewardsServiceSettings() As RewardsServiceSettings
    ''' <summary>
    ''' Holds map settings only. The zones themselves are in DeliveryZones, and the contract does
    ''' not say that GetDeliveryZones touches this object.
    ''' </summary>
    Property DeliveryMapSettings() As DeliveryMapSettings
    ''' <summary>
    ''' The element type is Integer?, so entries may be Nothing. Check HasValue before using an
    ''' entry as a language id.
    ''' </summary>
    Property LanguagesInUse() As List(Of Integer?)
    ''' <summary>
    ''' RefundReasons, NoSaleReasons, RemovedItemReasons and VoidReasons are four separate lists,
    ''' each with its own element type. Nothing here gives them a common type, so code that handles
    ''' reasons generically needs a branch or adapter for each list.
    ''' </summary>
    Property RefundReasons() As List(Of RefundReason)
    ''' <summary>
    ''' No loader for this list is declared in the contract. It changes only by assignment here, or
    ''' through the implementation's own loading.
    ''' </summary>
    Property NoSaleReasons() As List(Of NoSaleReason)
    ''' <summary>
    ''' A single header object, not a String. PrintReport accepts only the finished report text, so
    ''' a caller who wants this header on a printout must build it into that String before the call.
    ''' </summary>
    Property MiniReportHeaderText() As MiniReportHeaderText
    ''' <summary>
    ''' Filled for callers by awaiting GetCustomerAccounts. GetCustomer instead returns one Customer
    ''' through its own Task, so a single lookup does not need this whole list to be loaded first.
    ''' </summary>
    Property CustomerAccounts() As List(Of CustomerAccount)
    ''' <summary>
    ''' No method in this contract loads or refreshes TransactionTypes. The list stays as it is
    ''' until someone assigns a new one.
    ''' </summary>
    Property TransactionTypes() As List(Of TransactionType)
    ''' <summary>
    ''' Holds the currency entries themselves. The TT_ texts for foreign tendered and change amounts
    ''' are labels only and hold none of these values.
    ''' </summary>
    Property ForeignCurrencies() As List(Of ForeignCurrency)
    ''' <summary>
    ''' Both permission lists have settable setters. The contract does not tie them together, so one
    ''' can be replaced without the other.
    ''' </summary>
    Property PermissionMapListAll() As List(Of PermissionMapping)
    ''' <summary>
    ''' The list is named PermissionsListAll, while the loader is named GetPermissionsList. The
    ''' contract itself does not state which property each Get method fills.
    ''' </summary>
    Property PermissionsListAll() As List(Of Permission)
    ''' <summary>
    ''' Holds OrderType objects. TT_ORDERTYPE and TT_ORDERTYPES are separate String members and do
    ''' not change when this list does.
    ''' </summary>
    Property OrderTypes() As List(Of OrderType)
    ''' <summary>
    ''' Nothing in this contract requires CurrentUser to be one of these entries, or to stay in step
    ''' when the list is replaced.
    ''' </summary>
    Property Users() As List(Of User)
    ''' <summary>
    ''' Holds Language objects, while LanguagesInUse holds nullable ids. The contract does not
    ''' require every id in use to appear here, so a lookup from an id into this list can find
    ''' nothing and must handle that case.
    ''' </summary>
    Property LanguageList() As List(Of Language)
    ''' <summary>
    ''' No Get method for customer types is declared here. The list changes only when it is assigned
    ''' or when the implementation loads it itself.
    ''' </summary>
    Property CustomerTypesList() As List(Of CustomerType)
    ''' <summary>
    ''' GetDeliveryZones is the loader whose name matches this list. Its bare Task carries no zones,
    ''' so read the list only after that await has finished.
    ''' </summary>
    Property DeliveryZones() As List(Of DeliveryZone)
    ''' <summary>
    ''' Discounts and DiscountAssignments come from two separate calls, and awaiting GetDiscounts
    ''' does not await GetDiscountAssignments. Code that matches assignments to discounts awaits
    ''' both first, for example with Task.WhenAll(GetDiscounts(), GetDiscountAssignments()).
    ''' </summary>
    Property Discounts() As List(Of Discount)
    Property DiscountAssignments() As List(Of DiscountAssignment)
    ''' <summary>
    ''' Holds Tax objects. TaxRatesValueList is a separate read-only picker list, and editing Taxes
    ''' in place is not promised to change the picker entries.
    ''' </summary>
    Property Taxes() As List(Of Tax)
    Property RemovedItemReasons() As List(Of RemovedItemReason)
    ''' <summary>
    ''' This is the only collection here typed as ObservableCollection. Adding or removing charts in
    ''' place raises change notifications for bound views. Assigning a new collection raises nothing
    ''' through this contract, because the interface does not inherit INotifyPropertyChanged.
    ''' </summary>
    Property SeatingCharts() As ObservableCollection(Of SeatingChart)
    ''' <summary>
    ''' Details are a plain List, so changes to them are not announced the way changes to
    ''' SeatingCharts are. RefreshSeatingChartDetails is the contract's way to reload them.
    ''' </summary>
    Property SeatingChartDetails() As List(Of SeatingChartDetail)
    Property EventPricing() As List(Of EventPricing)
    ''' <summary>
    ''' This is separate from the TT_ string properties below. The contract does not guarantee that
    ''' editing this list changes any TT_ value.
    ''' </summary>
    Property Translations() As List(Of TranslationsReference)
    Property KeyboardMapList() As List(Of KeyboardMap)
    Property ReceiptPrinterSettings() As ReceiptPrinterSettings
    ''' <summary>
    ''' Stored prep printer settings. GetPrepPrinterSettings returns a bare Task, so read this
    ''' property only after that await has finished.
    ''' </summary>
    Property PrepPrinterSettings() As PrepPrinterSettings
    ''' <summary>
    ''' LabelPrinterSettings is one object, while LabelPrinterDeviceSettings is a list of per-device
    ''' entries. The contract keeps them as two members and does not merge them.
    ''' </summary>
    Property LabelPrinterSettings() As LabelPrinterSettings
    Property LabelPrinterDeviceSettings() As List(Of LabelPrinterDeviceSetting)
    Property CreditCardSignatureSlipSettings() As CreditCardSignatureSlipSettings
    ''' <summary>
    ''' Holds the uiTransactionButton entries. TT_TRANSACTIONBUTTONS and
    ''' TT_TRANSACTIONBUTTONSBACKGROUND are separate String members that hold text, not button data.
    ''' </summary>
    Property UiTransactionButtons() As List(Of uiTransactionButton)
    ''' <summary>
    ''' A single settings object. TT_INVALIDPHONE and TT_PHONENUMBERERROR are texts only, and no
    ''' member of this contract checks a number against this format.
    ''' </summary>
    Property PhoneFormatSettings() As PhoneFormatSettings
    Property InventoryItemAssignments() As List(Of InventoryItemAssignment)
    ''' <summary>
    ''' AppTheme and TitleBar are single objects named like their types. Both are settable, so
    ''' screens reading them see whatever instance was assigned last.
    ''' </summary>
    Property AppTheme() As AppTheme
    Property TitleBar() As TitleBar
    Property VoidReasons() As List(Of VoidReason)
    ''' <summary>
    ''' MerchantId and StoreId are strings, not numbers, so either may be Nothing or empty. Check
    ''' before building requests or keys from them.
    ''' </summary>
    Property MerchantId() As String
    ''' <summary>
    ''' Kept apart from MerchantId, and the contract does not require the two to be set together. A
    ''' request that needs both must check each one.
    ''' </summary>
    Property StoreId() As String
    Property WordFilters() As List(Of WordFilter)
    ''' <summary>
    ''' A plain list with no Get method declared here. Nothing in the contract raises an event when
    ''' it is replaced.
    ''' </summary>
    Property OrderEventDefinitions() As List(Of OrderEventDefinition)
    ''' <summary>
    ''' These commands are settable, so a consumer can replace the command a bound button runs.
    ''' Views bound to the old instance keep it until the binding is re-evaluated.
    ''' </summary>
    Property ShowMenuItemEditorCommand() As ICommand
    ''' <summary>
    ''' Settable like ShowMenuItemEditorCommand. If either command is set to Nothing, a button bound
    ''' to it has no command to run.
    ''' </summary>
    Property HideEditorCommand() As ICommand
    ''' <summary>
    ''' Boolean properties read False until something assigns them.
    ''' </summary>
    Property RegularMenuItemEditorVisible() As Boolean
    ''' <summary>
    ''' IsEditMode and RegularMenuItemEditorVisible are independent flags, and the contract changes
    ''' neither when the other changes. Code that enters edit mode and also opens the editor must
    ''' set both.
    ''' </summary>
    Property IsEditMode() As Boolean
    ''' <summary>
    ''' Like the other Get methods that return a bare Task, this hands back no data. What it loads
    ''' is visible only through the matching property, so await it before reading that property.
    ''' </summary>
    Function GetEventPricing() As Task
    ''' <summary>
    ''' Returns a bare Task. A failure reaches the caller only as an exception rethrown at Await,
    ''' and a call that is never awaited leaves that exception unobserved.
    ''' </summary>
    Function GetDiscounts() As Task
    Function GetDiscountAssignments() As Task
    ''' <summary>
    ''' This is a DateTime value, so it is never Nothing; a caller cannot tell "not loaded" from a
    ''' real time by checking for Nothing.
    ''' </summary>
    Property BusinessDayStartTime() As DateTime
    ''' <summary>
    ''' Unlike Discounts, PriceRules has no Get method in this contract. It changes only by
    ''' assignment here, or through the implementation's own loading.
    ''' </summary>
    Property PriceRules() As List(Of PriceRule)
    ''' <summary>
    ''' These are plain strings with no ids. Callers compare them by text, and the contract fixes no
    ''' casing or ordering.
    ''' </summary>
    Property CitiesList() As List(Of String)
    ''' <summary>
    ''' GetStreets is the loader named for this list, and GetCities for CitiesList. A form showing
    ''' both needs both awaits, because awaiting one Task does not await the other.
    ''' </summary>
    Property StreetsList() As List(Of String)
    Function GetCustomerAccounts() As Task
    Function GetStreets() As Task
    Function GetCities() As Task
    ''' <summary>
    ''' includeSalesData lets the caller ask for a customer with or without sales figures. The
    ''' awaited result may be Nothing, since the return type is a reference type.
    ''' </summary>
    Function GetCustomer(customerDetailsId As Integer, includeSalesData As Boolean) As Task(Of Customer)
    ''' <summary>
    ''' Unlike the cached list properties, this is a method with its own Task(Of List). Each call is
    ''' a separate asynchronous operation, and its result is not stored on this interface.
    ''' </summary>
    Function UnsentDeliveriesList() As Task(Of List(Of OpenDelivery))
    ''' <summary>
    ''' This is settable with no link to Users or CurrentPermission. Code that changes the user must
    ''' also update the permission if the two are meant to agree.
    ''' </summary>
    Property CurrentUser() As User
    ''' <summary>
    ''' This is a single Permission object, distinct from PermissionsListAll and
    ''' PermissionMapListAll. The contract does not derive one from the others.
    ''' </summary>
    Property CurrentPermission() As Permission
    ''' <summary>
    ''' A plain flag with no behaviour attached by the contract. TableStatusDefinitions can still
    ''' hold entries while this reads False.
    ''' </summary>
    Property TableStatusEnabled() As Boolean
    ''' <summary>
    ''' The contract attaches no behaviour to this flag. Any confirmation step depends on code that
    ''' reads it.
    ''' </summary>
    Property ShowSubmitConfirmation() As Boolean
    ''' <summary>
    ''' Settable at runtime. Nothing here raises an event when it changes, so readers see a new
    ''' value only on their next read.
    ''' </summary>
    Property DebugLogEnabled() As Boolean
    ''' <summary>
    ''' Holds the store name as data. TT_BUSINESSNAME is a separate screen text, not this value.
    ''' </summary>
    Property BusinessName() As String
    ''' <summary>
    ''' A settings object from another library. It can be Nothing, and none of the SevenShifts
    ''' methods below takes a settings argument.
    ''' </summary>
    Property SevenShiftsSettings() As PosExtensions.SevenShifts.SevenShiftsSettingsInfo
    ''' <summary>
    ''' Another library's settings type, settable and possibly Nothing. No method in this contract
    ''' takes it as an argument.
    ''' </summary>
    Property UberEatsSettings() As PosExtensions.UberEats.Models.UberEatsSettingsInfo
    ''' <summary>
    ''' The default for skipRequired is compiled into each call site, so changing it here only
    ''' affects callers that are rebuilt. The Boolean result should be checked rather than ignored.
    ''' </summary>
    Function InitialSetup(Optional skipRequired As Boolean = False) As Task(Of Boolean)
    ''' <summary>
    ''' This is the only print call that is synchronous and returns a Boolean. The report text is
    ''' passed in whole, so the caller formats it before calling.
    ''' </summary>
    Function PrintReport(report As String) As Boolean
    ''' <summary>
    ''' The slip settings and receipt printer settings are passed in, not read from the properties
    ''' of the same names. A caller can print with settings other than the stored ones. reprint and
    ''' signatureSlipType are independent inputs chosen by the caller.
    ''' </summary>
    Function PrintSignatureSlip(orderId As Integer, reprint As Boolean, transactionId As Integer, creditCardSignatureSlipSettings As CreditCardSignatureSlipSettings, receiptPrinterSettings As ReceiptPrinterSettings, signatureSlipType As Enums.eSignatureSlipType) As Task
    ''' <summary>
    ''' Takes no chart id, so a caller cannot narrow the refresh through this signature.
    ''' SeatingCharts is loaded separately by GetSeatingCharts, and awaiting one of these does not
    ''' await the other.
    ''' </summary>
    Function RefreshSeatingChartDetails() As Task
    ''' <summary>
    ''' vatTax is passed per call rather than read from Taxes. The caller decides, for each receipt,
    ''' which tax treatment is sent.
    ''' </summary>
    Function SaveSevenShiftsReceipt(orderId As Integer, vatTax As Boolean) As Task
    ''' <summary>
    ''' The create and update time-punch calls take only a timesheet id. The caller picks which
    ''' method to call, because the contract has no single upsert.
    ''' </summary>
    Function SaveSevenShiftsTimePunch(timeSheetId As Integer) As Task
    ''' <summary>
    ''' Both time-punch calls return a bare Task. A failure reaches the caller only as an exception
    ''' rethrown at Await, and a call that is never awaited leaves that exception unobserved.
    ''' </summary>
    Function SaveSevenShiftsUpdateTimePunch(timeSheetId As Integer) As Task
    ''' <summary>
    ''' The Boolean result is the only outcome this contract exposes for the schedule fetch.
    ''' </summary>
    Function SevenShiftsRetrieveScheduleShift() As Task(Of Boolean)
    ''' <summary>
    ''' This takes the same arguments as SaveSevenShiftsReceipt. Pass the same vatTax value used
    ''' when the receipt was saved, so both sides see matching figures.
    ''' </summary>
    Function VoidOrderSevenShifts(orderId As Integer, vatTax As Boolean) As Task
    ''' <summary>
    ''' Break start and end take the whole TimeSheet object rather than an id. The caller must hold
    ''' a current TimeSheet instance.
    ''' </summary>
    Function SevenShiftsStartBreak(timeSheet As TimeSheet) As Task
    ''' <summary>
    ''' Like SevenShiftsStartBreak, this returns no TimeSheet. A caller that needs the sheet's state
    ''' after the call must get it again rather than expect a result.
    ''' </summary>
    Function SevenShiftsEndBreak(timeSheet As TimeSheet) As Task
    ''' <summary>
    ''' These lists are read-only properties, so consumers cannot assign new lists. Each pairs a
    ''' description with an Integer value for pickers.
    ''' </summary>
    ReadOnly Property RegularMenuCategoriesValueList() As List(Of DescriptionIntegerValuePair)
    ''' <summary>
    ''' A separate list from RegularMenuCategoriesValueList. A picker for bar categories binds to
    ''' this one and gets none of the regular menu entries.
    ''' </summary>
    ReadOnly Property BarMenuCategoriesValueList() As List(Of DescriptionIntegerValuePair)
    ReadOnly Property MenuTypeValueList() As List(Of DescriptionIntegerValuePair)
    ''' <summary>
    ''' The contract does not say how the Integer values here map to entries in the Taxes property.
    ''' Do not treat them as positions in that list.
    ''' </summary>
    ReadOnly Property TaxRatesValueList() As List(Of DescriptionIntegerValuePair)
    ReadOnly Property ButtonPositionValueList() As List(Of DescriptionIntegerValuePair)
    ReadOnly Property VisibilityValueList() As List(Of DescriptionIntegerValuePair)
    ReadOnly Property AvailabilityValueList() As List(Of DescriptionIntegerValuePair)
    ''' <summary>
    ''' Read-only like its neighbours. The contract declares no separate revenue-center list, so
    ''' this picker list is the only member here that carries revenue centers.
    ''' </summary>
    ReadOnly Property RevenueCentersValueList() As List(Of DescriptionIntegerValuePair)
    ''' <summary>
    ''' Separate from the AgeVerificationMethods property. An Integer picked from this list is not
    ''' promised to index that list.
    ''' </summary>
    ReadOnly Property AgeVerificationValueList() As List(Of DescriptionIntegerValuePair)
    ''' <summary>
    ''' This is a synchronous method rather than a property, because it takes bounds. The contract
    ''' fixes neither whether the bounds are inclusive nor what happens when the minimum is greater
    ''' than the maximum.
    ''' </summary>
    Function NumericRangeValueList(minimumValue As Integer, maximumValue As Integer) As List(Of DescriptionIntegerValuePair)

    ''' <summary>
    ''' This is a single settable flag shared by every caller of this object. Whoever sets it must
    ''' also clear it, or it stays set for later actions.
    ''' </summary>
    Property PermissionOverrideValue() As Boolean

    ''' <summary>
    ''' The statement is passed as one string, and the Integer result arrives through the Task.
    ''' </summary>
    Function SqlExecute(sql As String) As Task(Of Integer)
    ''' <summary>
    ''' The statement with its values as parameters, each property of parameters named as its @ name.
    ''' </summary>
    Function SqlExecute(sql As String, parameters As Object) As Task(Of Integer)
    ''' <summary>
    ''' Setting keys are plain strings, so a misspelled key still compiles. The three getters differ
    ''' only in the type they return for a key.
    ''' </summary>
    Function GetNumericSetting(settingKey As String) As Task(Of Double)
    ''' <summary>
    ''' A Boolean has only two values, so the result alone cannot mark a missing key apart from a
    ''' setting that is False.
    ''' </summary>
    Function GetBooleanSetting(settingKey As String) As Task(Of Boolean)
    ''' <summary>
    ''' The only one of the three getters whose result type can carry Nothing. Check the String for
    ''' Nothing or empty before use.
    ''' </summary>
    Function GetStringSetting(settingKey As String) As Task(Of String)
    ''' <summary>
    ''' The bare Task carries no users. Users is the property whose name matches this loader, so
    ''' read it only after the await.
    ''' </summary>
    Function GetUsers() As Task
    Function GetPermissionsList() As Task
    ''' <summary>
    ''' Separate from GetPermissionsList. To have both permission lists ready, await both calls, or
    ''' start both and await Task.WhenAll on them.
    ''' </summary>
    Function GetPermissionsMap() As Task
    Function GetDeliveryZones() As Task
    Function GetSeatingCharts() As Task
    Function GetPrepPrinterSettings() As Task
    ''' <summary>
    ''' englishText is the lookup input. The default language id is compiled into each call site, so
    ''' changing it here needs callers to be rebuilt.
    ''' </summary>
    Function GetLocalTranslation(englishText As String, Optional userLanguageId As Integer = 99) As Task(Of String)

    ''' <summary>
    ''' Each TT_ property holds one screen text as a String. Visual Basic names are
    ''' case-insensitive, so a new TT_ name differing from an existing one only by case, such as
    ''' TT_BARTABID beside TT_BarTabId, is a duplicate member.
    ''' </summary>
    Property TT_PERMISSIONOVERRIDES As String
    ''' <summary>
    ''' The override texts above and this denial text are plain Strings. Nothing in the contract
    ''' connects them to PermissionOverrideValue or CurrentPermission, so when to show them is up to
    ''' the caller.
    ''' </summary>
    Property TT_PERMISSIONDENIED As String
    ''' <summary>
    ''' Several TT_ names are near-duplicates, such as TT_SWIPE_CARD and TT_SWIPECARD, or TT_CANCEL
    ''' and TT_CANCELBUTTON. They are separate properties, so each must be set on its own.
    ''' </summary>
    Property TT_CARDALREADYACTIVATEDUSEADDVALUE As String
    ''' <summary>
    ''' Each long prompt is a single property. Implementing classes bind to interface members by
    ''' name through their Implements clauses, so renaming any TT_ member stops every implementer
    ''' from compiling until it is updated.
    ''' </summary>
    Property TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME As String
    Property TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION As String
    Property TT_OVERRIDEREQUIRED As String
    ''' <summary>
    ''' TT_INSTOCK through TT_NEWDEVICEREGISTRATION sit ahead of the alphabetical block. A reader
    ''' scanning by first letter will not find them there.
    ''' </summary>
    Property TT_INSTOCK As String
    Property TT_NOTVALIDON As String
    Property TT_ADJUSTORDERPRICE As String
    Property TT_UPDATEORDERREADYTIME As String
    Property TT_DELIVERYPARTNERFEEDBACK As String
    ''' <summary>
    ''' TT_MARKTHEORDERREADY, TT_MARKTHEORDERREADYFORPICKUP and TT_MARKORDERREADY at the end are
    ''' three separate properties with no link between them. Setting one leaves the others
    ''' unchanged.
    ''' </summary>
    Property TT_MARKTHEORDERREADY As String
    Property TT_SELECTTHEREASONTOCANCELTHEORDER As String
    Property TT_SELECTTHEREASONTOREJECTTHEORDER As String
    Property TT_MARKTHEORDERREADYFORPICKUP As String
    Property TT_SELECTTHEORDERREADYTIME As String
    ''' <summary>
    ''' TT_READYNOW and TT_Now further down are two members, and neither is built from the other.
    ''' </summary>
    Property TT_READYNOW As String
    Property TT_FULFILLMENTISSUES As String
    Property TT_MANAGEORDER As String
    ''' <summary>
    ''' TT_STARTBREAK and TT_ENDBREAK are labels only. SevenShiftsStartBreak and SevenShiftsEndBreak
    ''' take a TimeSheet, and their signatures carry no text.
    ''' </summary>
    Property TT_STARTBREAK As String
    Property TT_ENDBREAK As String
    Property TT_DELIVERYAPPMOBILEDEVICECODE As String
    Property TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO As String
    Property TT_VERIFICATIONCODE As String
    Property TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE As String
    Property TT_NEWDEVICEREGISTRATION As String
    ''' <summary>
    ''' From here the TT_ members run in alphabetical order. Member order in an interface has no
    ''' effect, so placement is for readers only.
    ''' </summary>
    Property TT_ACCOUNT As String
    ''' <summary>
    ''' TT_ACCOUNT, TT_ACCOUNTID and TT_ACCOUNTSTATUS differ by suffix, so each needs its own
    ''' translation. A shared prefix gives no fallback from one to another.
    ''' </summary>
    Property TT_ACCOUNTID As String
    Property TT_ACCOUNTSTATUS As String
    Property TT_ACCRUED As String
    Property TT_ACCTNUMBER As String
    Property TT_ACTIVATE As String
    Property TT_ACTIVATED As String
    Property TT_ACTIVETIMERSMESSAGE As String
    ''' <summary>
    ''' TT_ADD, TT_ADDNEW and TT_ADDTOORDER are separate members. A screen that wants one of these
    ''' texts must name that member exactly.
    ''' </summary>
    Property TT_ADD As String
    Property TT_ADDAMODIFIERTO As String
    Property TT_ADDANEWMENUITEMCOUNTER As String
    Property TT_ADDANYWAY As String
    Property TT_ADDEDTOORDER As String
    Property TT_ADDGRATUITY As String
    Property TT_ADDITIONALPAYMENT As String
    Property TT_ADDNAME As String
    Property TT_ADDNEW As String
    Property TT_ADDNOTE As String
    ''' <summary>
    ''' TT_ADDNOTE and TT_ADDNOTES differ only by a trailing S, and Visual Basic treats them as two
    ''' members. Writing one where the other was meant still compiles and shows the other text.
    ''' </summary>
    Property TT_ADDNOTES As String
    Property TT_ADDRESS As String
    Property TT_ADDRESSLINE2 As String
    Property TT_ADDRESSLINE3 As String
    Property TT_ADDRESSNOTES As String
    Property TT_ADDROUND As String
    Property TT_ADDTIP As String
    Property TT_ADDTOORDER As String
    Property TT_ADDVALUE As String
    Property TT_ADDVALUETOTAL As String
    Property TT_ADJUSTTIP As String
    ''' <summary>
    ''' TT_ADULT and TT_ADULTS hold singular and plural forms apart. Choosing by count, such as
    ''' TT_ADULT for 1 and TT_ADULTS for 2, is left to callers.
    ''' </summary>
    Property TT_ADULT As String
    Property TT_ADULTS As String
    Property TT_AGE As String
    Property TT_AGEVERIFICATIONREQUIRED As String
    ''' <summary>
    ''' Mixed-case names like TT_All are still matched without regard to case. Adding TT_ALL would
    ''' clash with this one.
    ''' </summary>
    Property TT_All As String
    Property TT_ALLITEMSSHOWN As String
    Property TT_ALLOWADDITIONALITEM As String
    Property TT_ALLOWOVERRIDE As String
    Property TT_ALLPLUITEMSSHOWN As String
    Property TT_ALLSKUITEMSSHOWN As String
    Property TT_ALLSTATIONS As String
    Property TT_ALLSTATIONSALLDRAWERS As String
    ''' <summary>
    ''' Written TT_AllTypes, but because Visual Basic ignores case in names, a caller writing
    ''' TT_ALLTYPES reaches this same member.
    ''' </summary>
    Property TT_AllTypes As String
    Property TT_ALLUSERS As String
    Property TT_ALTERNATEPHONE As String
    ''' <summary>
    ''' TT_AM and TT_PM are separate members. A caller formatting a 12-hour time picks one per
    ''' value, for example TT_PM for 14:30.
    ''' </summary>
    Property TT_AM As String
    Property TT_AMOUNT As String
    Property TT_AMOUNTTENDERED As String
    ''' <summary>
    ''' TT_AMOUNTTENDERED, TT_AMOUNTTENDEREDFOREIGN and TT_AMOUNTTENDEREDLOCAL are three labels. The
    ''' amounts themselves, and the entries in ForeignCurrencies, live elsewhere.
    ''' </summary>
    Property TT_AMOUNTTENDEREDFOREIGN As String
    Property TT_AMOUNTTENDEREDLOCAL As String
    Property TT_AMOUNTTOMYHOUSEACCOUNT As String
    Property TT_ANYTABLE As String
    Property TT_APPLICATIONTHEME As String
    Property TT_ARCHIVED As String
    Property TT_ARRIVALTIME As String
    Property TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW As String
    Property TT_ASSIGNTONEXTGUEST As String
    Property TT_AT As String
    Property TT_ATLEASTONEADDRESSISREQUIRED As String
    Property TT_AUTHCODE As String
    Property TT_AUTHORIZEDAMOUNT As String
    Property TT_AUTOMATIC As String
    Property TT_AUTOMATICGRATUITY As String
    Property TT_AUTOMATICGRATUITYSETTINGS As String
    Property TT_AUTOMATICSTARTUPDESCRIPTION As String
    Property TT_AUTOMATICSTARTUPDISABLED As String
    Property TT_AUTOMATICSTARTUPENABLED As String
    Property TT_AVAILABLE As String
    Property TT_AVAILABLEBALANCE As String
    Property TT_AVAILABLEBONUS As String
    Property TT_AVERAGE As String
    Property TT_AVERAGEDURATION As String
    Property TT_AVERAGEORDER As String
    Property TT_BACK As String
    Property TT_BACKGROUNDEND As String
    Property TT_BACKGROUNDSTART As String
    Property TT_BACKOFFICE As String
    Property TT_BACKSPACEBUTTON As String
    Property TT_BACKTOLIST As String
    Property TT_BACKTOMENU As String
    Property TT_BADGEID As String
    Property TT_BALANCE As String
    Property TT_BALANCEDUE As String
    Property TT_BANK As String
    Property TT_BANKREPORT As String
    Property TT_BARCODE As String
    Property TT_BARITEMSALESREPORT As String
    Property TT_BARMENU As String
    Property TT_BARTAB As String
    Property TT_BarTabId As String
    Property TT_BARTABLIMIT As String
    Property TT_BARTABOPTIONS As String
    Property TT_BARTABS As String
    Property TT_BATCH As String
    Property TT_BATCHSETTLEMENT As String
    Property TT_BEVERAGESELECTIONREQUIRED As String
    Property TT_BEVERAGESELECTIONREQUIREDFOR As String
    Property TT_BLOCK As String
    Property TT_BLOCKNUMBER As String
    Property TT_BONUSTODATE As String
    Property TT_BULKITEMWEIGHTENTRY As String
    Property TT_BUSINESSNAME As String
    Property TT_CALLAVOICENUMBERFORAUTHORIZATION As String
    Property TT_CALLCENTER As String
    Property TT_CALLCENTERMESSAGES As String
    Property TT_CALLCENTERORDER As String
    Property TT_CANCEL As String
    Property TT_CANCELAMOUNT As String
    Property TT_CANCELBUTTON As String
    Property TT_CANCELCLOCKOUT As String
    Property TT_CANCELDELIVERY As String
    Property TT_CANCELDEPOSIT As String
    Property TT_CANCELED As String
    Property TT_CANCELMANUALCARDENTRY As String
    Property TT_CANCELORDER As String
    Property TT_CANCELORDERCONFIRMATION As String
    Property TT_CANCELORDERCONFIRMATIONTEXT As String
    Property TT_CANCELPAYMENT As String
    Property TT_CANCELPAYOUT As String
    Property TT_CANCELPRICECHANGE As String
    Property TT_CANCELRESERVATION As String
    Property TT_CANCELSERVERTRANSFER As String
    Property TT_CANCELTAB As String
    Property TT_CANCELVOID As String
    Property TT_CANCELWEIGHTENTRY As String
    Property TT_CAPTURE As String
    Property TT_CARD As String
    Property TT_CARDDEACTIVATED As String
    Property TT_CARDEXPIRED As String
    Property TT_CARDHOLDER As String
    Property TT_CARDID As String
    Property TT_CARDISSUER As String
    Property TT_CARDNOTFOUND As String
    Property TT_CARDOUTOFFUNDS As String
    Property TT_CARDSTATUS As String
    Property TT_CARDSWIPE As String
    Property TT_CARDTRACK As String
    Property TT_CARDTYPE As String
    Property TT_CASH As String
    Property TT_CASHBACK As String
    Property TT_CASHBANK As String
    Property TT_CASHDISCOUNT As String
    Property TT_CASHDRAWER As String
    Property TT_CASHDRAWERCOUNT As String
    Property TT_CashDrawerId As String
    Property TT_CASHDRAWEROPEN As String
    Property TT_CASHDRAWERS As String
    Property TT_CASHDRAWERSETTINGS As String
    Property TT_CASHDROPDELETECONFIRMATION As String
    Property TT_CashDropId As String
    Property TT_CASHDROPS As String
    Property TT_CASHGRATUITIESDECLARATION As String
    Property TT_CASHIER As String
    Property TT_CASHINDRAWER As String
    Property TT_CASHPAIDOUT As String
    Property TT_CASHPAYOUT As String
    Property TT_CHANGE As String
    Property TT_CHANGECUSTOMER As String
    Property TT_CHANGEDRIVER As String
    Property TT_CHANGEDUE As String
    Property TT_CHANGEDUEFOREIGN As String
    Property TT_CHANGEDUEINCLUDES As String
    Property TT_CHANGEITEMNAME As String
    Property TT_CHANGELOYALTYCARD As String
    Property TT_CHANGENAME As String
    Property TT_CHANGEPAYMENTMETHOD As String
    Property TT_CHANGEQUANTITYORGUEST As String
    Property TT_CHANGEREWARDSCARD As String
    Property TT_CHANGESTARTTIME As String
    Property TT_CHANGETABLE As String
    Property TT_CHANGETHECUSTOMERNAME As String
    Property TT_CHANGEWEIGHT As String
    Property TT_CHARGE As String
    Property TT_CHARGEAMOUNT As String
    ''' <summary>
    ''' TT_CheckedIn and TT_CHECKIN differ in letters, not only in case, so they are two members. A
    ''' new TT_CHECKEDIN would clash with TT_CheckedIn.
    ''' </summary>
    Property TT_CheckedIn As String
    Property TT_CHECKID As String
    Property TT_CHECKIN As String
    Property TT_CHECKINALL As String
    Property TT_CHECKINDELIVERY As String
    Property TT_CHECKS As String
    Property TT_CHILD As String
    Property TT_CHILDREN As String
    Property TT_CITY As String
    Property TT_CLEAR As String
    Property TT_CLEARALL As String
    Property TT_CLEARALLMENUITEMCOUNTERS As String
    Property TT_CLICKADDTOADDANEWADDRESS As String
    Property TT_CLICKDELETETODELETETHESELECTEDADDRESS As String
    Property TT_CLICKSAVEIFTHISISANEWLOYALTYCARD As String
    Property TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN As String
    Property TT_CLICKTOSAVE As String
    Property TT_CLOCKEDINAT As String
    Property TT_CLOCKEDINSINCE As String
    Property TT_CLOCKEDOUTAT As String
    Property TT_CLOCKIN As String
    Property TT_CLOCKOUT As String
    Property TT_CLOCKOUTATENDOFSHIFT As String
    Property TT_CLOSE As String
    Property TT_CLOSEZENRAREX As String
    Property TT_CLOSETAB As String
    Property TT_CLOUDSERVICECONNECTIONERROR As String
    Property TT_COIN As String
    Property TT_COLD As String
    Property TT_COMBINE As String
    Property TT_COMP As String
    Property TT_COMPITEM As String
    Property TT_COMPORDER As String
    Property TT_COMPORDERCONFIRMATIONMESSAGE As String
    Property TT_COMPOSE As String
    Property TT_COMPSBYITEMTYPE As String
    Property TT_CONFIRM As String
    Property TT_CONFIRMATION As String
    Property TT_CONFIRMED As String
    Property TT_CONFIRMMESSAGEDELETE As String
    Property TT_CONFIRMTRANSACTIONDETAILSTOPROCEED As String
    Property TT_CONTINUE As String
    Property TT_CONTINUEBUTTON As String
    Property TT_ConvertedToRegularOrder As String
    Property TT_COUNT As String
    Property TT_COUNTDRAWER As String
    Property TT_CREDIT As String
    Property TT_CREDITCARDFEES As String
    Property TT_CREDITCARDS As String
    Property TT_CREDITCARDTIPSREPORT As String
    Property TT_CREDITCARDTOTALS As String
    Property TT_CREDITCARDTRANSACTIONS As String
    Property TT_CURRENCY As String
    Property TT_CURRENTBUSINESSDAYTRANSACTIONS As String
    Property TT_CURRENTDAYALLPOSSTATIONS As String
    Property TT_CURRENTDEPOSITS As String
    Property TT_CURRENTDISCOUNT As String
    Property TT_CURRENTLIABILTIES As String
    Property TT_CURRENTLINEITEMDISCOUNTFOR As String
    Property TT_CURRENTLOCATION As String
    Property TT_CURRENTORDERDISCOUNTS As String
    Property TT_CURRENTPRICE As String
    Property TT_CURRENTQUANTITY As String
    Property TT_CURRENTSELECTION As String
    Property TT_CURRENTSTATUS As String
    Property TT_CUSTOMER As String
    Property TT_CUSTOMERACCOUNT As String
    Property TT_CUSTOMERACCOUNTBARCODE As String
    Property TT_CUSTOMERACCOUNTBARCODEDESCRIPTION As String
    Property TT_CUSTOMERACCOUNTPAYMENT As String
    Property TT_CUSTOMERACCOUNTSTATUS As String
    Property TT_CUSTOMERACCOUNTSUMMARY As String
    Property TT_CUSTOMERACCOUNTTRANSACTION As String
    Property TT_CUSTOMERBLOCKED As String
    Property TT_CUSTOMERIMAGE As String
    Property TT_CUSTOMERINFORMATION As String
    Property TT_CUSTOMERLOOKUP As String
    Property TT_CUSTOMERNAME As String
    Property TT_CUSTOMERNOTES As String
    Property TT_CUSTOMERRECEIPT As String
    Property TT_CUSTOMERSINCE As String
    Property TT_CUSTOMERTYPE As String
    Property TT_CUSTOMPAYMENT As String
    Property TT_DARKBACKGROUND As String
    Property TT_DATABASE As String
    Property TT_DATABASEUPDATEINPROGRESS As String
    Property TT_DATE As String
    Property TT_DATEBLOCKED As String
    Property TT_DATEISSUED As String
    Property TT_DATESOLD As String
    Property TT_DAYS As String
    Property TT_DEACTIVATE As String
    Property TT_DEBITSALE As String
    Property TT_DEDUCT As String
    Property TT_DEDUCTED As String
    Property TT_DEFAULTATTHISSTATION As String
    Property TT_DEFAULTNUMBEROFGUESTS As String
    Property TT_DELAY As String
    Property TT_DELAYORDER As String
    Property TT_DELETE As String
    Property TT_DELETECURRENTASSIGNMENT As String
    Property TT_DELETEWHENENDOFDAYISRUN As String
    Property TT_DELIVERIES As String
    Property TT_DELIVERIESOUT As String
    Property TT_DELIVERY As String
    Property TT_DELIVERYCHARGE As String
    Property TT_DELIVERYCHARGEDETAILS As String
    Property TT_DELIVERYCHARGES As String
    Property TT_DELIVERYCOMPLETE As String
    Property TT_DELIVERYOUT As String
    Property TT_DELIVERYSENTOUT As String
    Property TT_DELIVERYTRANSFERRED As String
    Property TT_DEPOSIT As String
    Property TT_DEPOSITTYPE As String
    Property TT_DESIGNER As String
    Property TT_DETAILS As String
    Property TT_DEVICE As String
    Property TT_DEVICEHISTORY As String
    Property TT_DISABLECARD As String
    Property TT_DISABLED As String
    Property TT_DISCARDCHANGESANDEXIT As String
    Property TT_DISCARDCHANGESANDRELOADORDER As String
    Property TT_DISCARDCHANGESANDRETURNTOMAINSCREEN As String
    Property TT_DISCARDCHANGESANDSTARTNEWORDER As String
    Property TT_DISCOUNT As String
    Property TT_DISCOUNTS As String
    Property TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER As String
    Property TT_DISTANCE As String
    Property TT_DONOTPRINT As String
    Property TT_DONOTRETURNTOINVENTORY As String
    Property TT_DOWNLOADINGACTIVEDEVICEINFORMATION As String
    Property TT_DOYOUWANTTOSHUTDOWNTHEAPP As String
    Property TT_DRAWER As String
    ''' <summary>
    ''' TT_DRAWERCOUNTBALANCED, TT_DRAWERCOUNTCORRECT, TT_DRAWERCOUNTOVER and TT_DRAWERCOUNTSHORT
    ''' are four result labels. Which one applies to a count is decided by calling code, not by this
    ''' interface.
    ''' </summary>
    Property TT_DRAWERCOUNTBALANCED As String
    Property TT_DRAWERCOUNTCORRECT As String
    Property TT_DRAWERCOUNTOVER As String
    Property TT_DRAWERCOUNTSHORT As String
    Property TT_DRAWEROPEN As String
    Property TT_DRAWERREPORT As String
    Property TT_DRAWERRESET As String
    Property TT_DrawerResetId As String
    Property TT_DRAWERSTART As String
    Property TT_DRAWERSTARTAMOUNT As String
    Property TT_DRAWERSTARTAMOUNTDESCRIPTION As String
    Property TT_DRINKRECIPIES As String
    Property TT_Driver As String
    Property TT_DRIVERLIABILITIES As String
    Property TT_DRIVERLIABILITYREPORT As String
    Property TT_DRIVERREPORT As String
    Property TT_DRW As String
    Property TT_DUE As String
    Property TT_DURATION As String
    Property TT_EDIT As String
    Property TT_EDITCUSTOMER As String
    Property TT_EDITLIMIT As String
    Property TT_EDITNAME As String
    Property TT_EDITRESERVATION As String
    Property TT_EDITWAITINGLISTENTRY As String
    Property TT_ELAPSEDTIME As String
    Property TT_EMAIL As String
    Property TT_EMAILMESSAGEBODY As String
    Property TT_EMAILMESSAGESUBJECT As String
    Property TT_EMPLOYEE As String
    Property TT_EMPLOYEEBANKING As String
    Property TT_EMPLOYEECLOCKIN As String
    Property TT_EMPLOYEESTATUS As String
    Property TT_ENABLED As String
    Property TT_ENDDATE As String
    Property TT_ENDOFDAY As String
    Property TT_ENDOFDAYCONFIRMATION As String
    Property TT_ENDOFDAYDISABLED As String
    Property TT_ENDOFDAYNOTE As String
    Property TT_ENDSHIFT As String
    Property TT_ENDSHIFTDRIVERMESSAGE As String
    Property TT_ENDSHIFTLOG As String
    Property TT_ENDSHIFTSERVERMESSAGE As String
    Property TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER As String
    Property TT_ENTERANYPARTOFTHEITEMNAME As String
    Property TT_ENTERAPASSWORD As String
    Property TT_ENTERAUSERNAME As String
    Property TT_ENTERCASHTIPSRECEIVED As String
    Property TT_ENTERNAME As String
    Property TT_ENTERTHEAMOUNT As String
    Property TT_ENTERTHEAMOUNTLESSGRATUITY As String
    Property TT_ENTERTHEAMOUNTTENDERED As String
    Property TT_ENTERTHEAMOUNTTENDEREDIN As String
    Property TT_ENTERTHEBADGEID As String
    Property TT_ENTERTHEBARTABNAME As String
    Property TT_ENTERTHECARDNUMBER As String
    Property TT_ENTERTHECERTIFICATEAMOUNT As String
    Property TT_ENTERTHECHECKAMOUNT As String
    Property TT_ENTERTHECHECKID As String
    Property TT_ENTERTHECOINSTOTAL As String
    Property TT_ENTERTHECURRENCYTOTAL As String
    Property TT_ENTERTHECUSTOMERNAME As String
    Property TT_ENTERTHEEXIRATIONDATE As String
    Property TT_ENTERTHEGIFTCARDAMOUNT As String
    Property TT_ENTERTHEGIFTCARDIDORSWIPETHECARD As String
    Property TT_ENTERTHEGIFTCARDNUMBER As String
    Property TT_ENTERTHEGIFTCERTIFICATEAMOUNT As String
    Property TT_ENTERTHEGIFTCERTIFICATEID As String
    Property TT_ENTERTHEGRATUITY As String
    Property TT_ENTERTHEGRATUITYAMOUNT As String
    Property TT_ENTERTHEITEMNAME As String
    ''' <summary>
    ''' The name mixes case in its middle part. Matching ignores case, so a caller may write that
    ''' part in capitals and still bind to this member.
    ''' </summary>
    Property TT_ENTERTHELoyaltyCardIdORSWIPETHECARD As String
    Property TT_ENTERTHEMESSAGE As String
    Property TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK As String
    Property TT_ENTERTHENUMBEROFADULTS As String
    Property TT_ENTERTHENUMBEROFCHILDREN As String
    Property TT_ENTERTHENUMBEROFGUESTS As String
    Property TT_ENTERTHEORDERNOTES As String
    Property TT_ENTERTHEORDERNUMBER As String
    Property TT_ENTERTHEPAGERID As String
    Property TT_ENTERTHEPAYMENTAMOUNT As String
    Property TT_ENTERTHEPERCENTAGE As String
    Property TT_ENTERTHEPHONENUMBER As String
    Property TT_ENTERTHEPRICE As String
    Property TT_ENTERTHEPRICEFOR As String
    Property TT_ENTERTHEPRICEFOREACHITEM As String
    Property TT_ENTERTHEREFERENCENUMBER As String
    Property TT_ENTERTHEROOMNUMBER As String
    Property TT_ENTERTHETransactionId As String
    Property TT_ENTERTHEVOICEAUTHORIZATIONCODE As String
    Property TT_ENTERTHEWEBORDERREADYTIME As String
    Property TT_ENTERTHEWEBORDERSTATUS As String
    Property TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE As String
    Property TT_ENTERYOURPASSWORD As String
    Property TT_ENTERYOURUSERNAME As String
    Property TT_ERROR As String
    Property TT_ERRORSAVINGORDER As String
    Property TT_EVALMSG As String
    Property TT_EVENTPRICING As String
    Property TT_EVENTPRICINGNONESELECTEDTEXT As String
    Property TT_EVERYONE As String
    Property TT_EXACTCHANGE As String
    Property TT_EXCLUDEDISCOUNTS As String
    Property TT_EXISTINGORDERUPDATE As String
    Property TT_EXITDESIGNER As String
    Property TT_EXPIRED As String
    Property TT_EXPIRES As String
    Property TT_EXTENSION As String
    Property TT_FAVORITES As String
    Property TT_FILTERBYNAMEADDRESSORPHONE As String
    Property TT_FINGERPRINT As String
    Property TT_FINISHED As String
    Property TT_FIRSTNAME As String
    Property TT_FIRSTORDER As String
    Property TT_FIXEDAMOUNT As String
    Property TT_FIXEDDISCOUNT As String
    Property TT_FIXEDDISCOUNTS As String
    Property TT_FOCUSTHEQRCODEANDTOUCH As String
    Property TT_FOREIGNCURRENCYTRANSACTION As String
    Property TT_FOREIGNEXCHANGETRANSACTION As String
    Property TT_FREE As String
    Property TT_GETFOLIOS As String
    Property TT_GETRESERVATIONS As String
    Property TT_GIFTCARD As String
    Property TT_GIFTCARDCASHOUT As String
    Property TT_GIFTCARDRETURN As String
    Property TT_GIFTCARDS As String
    Property TT_GIFTCARDSERVICE As String
    Property TT_GIFTCARDSTATUS As String
    Property TT_GIFTCARDTRANSACTION As String
    Property TT_GIFTCERTIFICATE As String
    Property TT_GIFTCERTIFICATES As String
    Property TT_GRANDTOTAL As String
    Property TT_GRATUITIES As String
    Property TT_GRATUITY As String
    Property TT_GRATUITYDETAILS As String
    Property TT_GUEST As String
    ''' <summary>
    ''' TT_GUESTCHECK2 through TT_GUESTCHECK5 are four separate properties, not an indexed list.
    ''' Code choosing a text by guest number needs a Select Case, for example mapping guest 3 to
    ''' TT_GUESTCHECK3.
    ''' </summary>
    Property TT_GUESTCHECK2 As String
    Property TT_GUESTCHECK3 As String
    Property TT_GUESTCHECK4 As String
    Property TT_GUESTCHECK5 As String
    Property TT_GUESTNAME As String
    Property TT_GUESTS As String
    Property TT_HELP As String
    Property TT_HIDE As String
    Property TT_HIDEBUTTON As String
    Property TT_HOLDALL As String
    Property TT_HOLDITEM As String
    Property TT_HOT As String
    Property TT_HOUR As String
    Property TT_HOURS As String
    Property TT_HOURSWORKED As String
    Property TT_IAGREETOCHARGETHEABOVETOTAL As String
    Property TT_IMAGEONLY As String
    Property TT_IN As String
    Property TT_INCLUDETAX As String
    Property TT_INCOMINGCALL As String
    Property TT_INFO As String
    Property TT_INSTALLATIONID As String
    Property TT_INSUFFICIENTQUANTITY As String
    Property TT_INUSE As String
    Property TT_INVALID As String
    Property TT_INVALIDADDRESS As String
    Property TT_INVALIDPHONE As String
    Property TT_INVALIDPLU As String
    Property TT_INVENTORY As String
    Property TT_INVENTORYCOUNT As String
    Property TT_INVENTORYSHRINKAGE As String
    Property TT_INVENTORYISRECALCULATED As String
    Property TT_INVENTORYUSAGE As String
    Property TT_ISSUED As String
    Property TT_ITEMNAME As String
    Property TT_ITEMNAMECONTAINS As String
    Property TT_ITEMNOTES As String
    Property TT_ITEMOUTOFSTOCK As String
    Property TT_ITEMPLUSTARTSWITH As String
    Property TT_ITEMPRICE As String
    Property TT_ITEMQUANTITYERROR As String
    Property TT_ITEMSALESREPORT As String
    Property TT_ITEMSKUSTARTSWITH As String
    Property TT_JOBTYPE As String
    ''' <summary>
    ''' Underscores are part of Visual Basic names, so TT_KEYBOARD_ENTRY and TT_KEYEDENTRY below are
    ''' distinct members. A new TT_KEYBOARDENTRY would be a third member rather than a clash.
    ''' </summary>
    Property TT_KEYBOARD_ENTRY As String
    Property TT_KEYEDENTRY As String
    Property TT_LANDLINE As String
    Property TT_LASTBARCODESCANNED As String
    Property TT_LASTENDOFDAY As String
    Property TT_LASTNAME As String
    Property TT_LASTORDER As String
    Property TT_LASTRESET As String
    Property TT_LASTUPDATED As String
    Property TT_LASTUSED As String
    Property TT_LATE As String
    ''' <summary>
    ''' TT_Later is mixed case, like TT_Now further on. Any casing of either name reaches the same
    ''' member.
    ''' </summary>
    Property TT_Later As String
    Property TT_LEFTONTAB As String
    Property TT_LICENSE As String
    Property TT_LICENSESTATUS As String
    Property TT_LIGHTBACKGROUND As String
    Property TT_LIMIT As String
    Property TT_LINEITEMDISCOUNT As String
    Property TT_LINEITEMDISCOUNTS As String
    Property TT_LOCATE As String
    Property TT_LOCATIONNAME As String
    Property TT_LOG As String
    Property TT_LOGIN As String
    Property TT_LOGINID As String
    Property TT_LOGOUT As String
    Property TT_LOGOUTCONFIRMATION As String
    Property TT_LOOKUP As String
    Property TT_LOWINVENTORYACTUAL As String
    Property TT_LOWINVENTORYESTIMATE As String
    Property TT_LOYALTY As String
    Property TT_LOYALTYCARD As String
    Property TT_LOYALTYCARDOUTOFFUNDS As String
    Property TT_LOYALTYCARDSUMMARY As String
    Property TT_MANAGER As String
    Property TT_MANAGETABLES As String
    Property TT_MANDATORYGRATUITIES As String
    Property TT_MANDATORYMODIFIERNOTSELECTED As String
    Property TT_MANDATORYTIPS As String
    Property TT_MANUALCARDENTRY As String
    Property TT_MANUALCREDITCARDENTRY As String
    Property TT_MANUALENTRY As String
    Property TT_MANUALWEIGHTENTRY As String
    Property TT_MAP As String
    Property TT_MAXIMUMAMOUNT As String
    Property TT_MENUITEMCOUNTERS As String
    Property TT_MENUITEMCOUNTERSDESCRIPTION As String
    Property TT_MESSAGE As String
    Property TT_MESSAGES As String
    Property TT_MINIMUMAGEREQUIRED As String
    Property TT_MINIMUMCASHTIPSDECLARATION As String
    Property TT_MINIMUMGUESTS As String
    Property TT_MINIMUMPHONENUMBERLENGTH As String
    Property TT_MINIMUMTIPSDECLARATION As String
    Property TT_MINIREPORTS As String
    Property TT_MINUTES As String
    Property TT_MISC As String
    Property TT_MISCITEM As String
    Property TT_MISCMODIFIER As String
    Property TT_MOBILEDEVICES As String
    Property TT_MOBILEPHONE As String
    Property TT_MODERATE As String
    Property TT_MODIFIER As String
    ''' <summary>
    ''' TT_My is a short standalone text, separate from TT_MYORDERS. The contract does not build
    ''' TT_MYORDERS from it.
    ''' </summary>
    Property TT_My As String
    Property TT_MYORDERS As String
    Property TT_NAME As String
    ''' <summary>
    ''' TT_NAME_CONTAINS keeps its underscore, so it differs from a name written TT_NAMECONTAINS.
    ''' TT_ITEMNAMECONTAINS, by contrast, has no underscore.
    ''' </summary>
    Property TT_NAME_CONTAINS As String
    Property TT_NAMEORADDRESS As String
    Property TT_NEVER As String
    Property TT_NEW As String
    Property TT_NEWADDRESS As String
    Property TT_NEWADDRESSCONFIRM As String
    Property TT_NEWCUSTOMER As String
    Property TT_NEWCUSTOMERLOCATION As String
    Property TT_NEWDELIVERY As String
    Property TT_NEWITEM As String
    Property TT_NEWMESSAGE As String
    Property TT_NEWORDER As String
    Property TT_NEWORDERASSIGNLOYALTYCARD As String
    Property TT_NEWORDERBUTTONS As String
    Property TT_NEWORDERBUTTONSBACKGROUND As String
    Property TT_NEWQUANTITY As String
    Property TT_NEWRESERVATION As String
    Property TT_NEWWAITINGLISTENTRY As String
    Property TT_NEXT As String
    ''' <summary>
    ''' TT_NO and TT_YES are independent members. A yes-or-no prompt must read both.
    ''' </summary>
    Property TT_NO As String
    Property TT_NOBALANCEDUE As String
    Property TT_NOCHANGEDUE As String
    Property TT_NOCUSTOMERASSIGNED As String
    Property TT_NODEVICEHISTORYFOUND As String
    Property TT_NOJOBSASSIGNED As String
    Property TT_NOLINEITEMDISCOUNTSETFOR As String
    Property TT_NOLOYALTYCARD As String
    Property TT_NONCASHGRATUITIES As String
    Property TT_NONCASHTIPS As String
    Property TT_NONCASHTIPSDETAIL As String
    Property TT_NONCASHTIPSREPORT As String
    Property TT_NORECEIPT As String
    Property TT_NORECORDS As String
    Property TT_NOREGISTEREDDEVICESDEFINED As String
    Property TT_NOREWARDSCARD As String
    Property TT_NOSALE As String
    Property TT_NOSHOW As String
    Property TT_NOTCLOCKEDIN As String
    Property TT_NOTE As String
    Property TT_NOTES As String
    Property TT_NOTIP As String
    Property TT_NOTIPADDED As String
    Property TT_NOTVOIDSALEPRESSADDBUTTON As String
    Property TT_Now As String
    Property TT_NUMBER As String
    Property TT_OCCASION As String
    Property TT_OF As String
    Property TT_OK As String
    Property TT_ONETIMEDISCOUNT As String
    Property TT_ONETIMEPRICECHANGEFOR As String
    Property TT_OPEN As String
    Property TT_OPENDELIVERIES As String
    Property TT_OPENORDER As String
    Property TT_OPENORDERS As String
    Property TT_OPENORDERSCOUNT As String
    Property TT_OPENORDERSTOTAL As String
    Property TT_OPENPREAUTH As String
    Property TT_OPENPREAUTHCOUNT As String
    Property TT_OPENPREAUTHREPORT As String
    Property TT_OPENPREAUTHS As String
    Property TT_OPENTABS As String
    Property TT_OPENTHECAMERAAPPANDSCANTHEQRCODE As String
    Property TT_OPTIONS As String
    Property TT_ORDER As String
    Property TT_ORDERDETAILS As String
    Property TT_ORDERENTRYSCREENFUNCTIONBUTTONS As String
    Property TT_ORDERENTRYSCREENSETTINGS As String
    Property TT_ORDERENTRYSCREENSETTLEBUTTONS As String
    Property TT_ORDERENTRYSCREENSUBMITBUTTON As String
    Property TT_ORDERHASTRANSACTIONS As String
    Property TT_ORDERHISTORY As String
    Property TT_ORDERID As String
    Property TT_ORDERMANAGEMENT As String
    Property TT_ORDERMODIFIEDATANOTHERSTATION As String
    Property TT_ORDERNAME As String
    Property TT_ORDERNO As String
    Property TT_ORDERNOTES As String
    ''' <summary>
    ''' TT_OrderNotFound is mixed case among all-caps neighbours. Visual Basic matches it without
    ''' regard to case, just as it does the other mixed-case names.
    ''' </summary>
    Property TT_OrderNotFound As String
    Property TT_ORDERNUMBER As String
    Property TT_ORDEROPTIONS As String
    Property TT_ORDERS As String
    Property TT_ORDERSPLITINTO As String
    Property TT_ORDERSTHISTRIP As String
    Property TT_ORDERSTODAY As String
    Property TT_ORDERSUMMARY As String
    Property TT_ORDERTOTAL As String
    Property TT_ORDERTRANSFERRED As String
    Property TT_ORDERTYPE As String
    Property TT_ORDERTYPES As String
    Property TT_ORDERVOIDS As String
    Property TT_ORIGINALQUANTITY As String
    Property TT_OTHERSETTINGS As String
    ''' <summary>
    ''' TT_Out and TT_IN differ in letters, so both exist. Adding TT_OUT would clash with TT_Out.
    ''' </summary>
    Property TT_Out As String
    Property TT_OVERBARTABLIMIT As String
    Property TT_OVERRIDEDUPLICATETRANSACTION As String
    Property TT_PAGER As String
    Property TT_PAID As String
    Property TT_PASSWORD As String
    Property TT_PAYATDELIVERY As String
    Property TT_PAYATPICKUP As String
    Property TT_PAYMENT As String
    Property TT_PAYMENTAMOUNT As String
    Property TT_PAYMENTMETHOD As String
    Property TT_PAYOUT As String
    Property TT_PAYOUTNOTE As String
    Property TT_PCNAME As String
    ''' <summary>
    ''' TT_PERCENT, TT_PERCENTAGE and TT_PERCENTAGEDISCOUNT are separate members with separate
    ''' texts. Filling one does not fill the others.
    ''' </summary>
    Property TT_PERCENT As String
    Property TT_PERCENTAGE As String
    Property TT_PERCENTAGEDISCOUNT As String
    Property TT_PHONE As String
    Property TT_PHONENUMBER As String
    Property TT_PHONENUMBERBLOCKED As String
    Property TT_PHONENUMBERERROR As String
    Property TT_PICKONLYONE As String
    Property TT_PINLOGIN As String
    Property TT_PLEASEREPLYTOCONFIRMYOURRESERVATION As String
    Property TT_PLEASEWAIT As String
    Property TT_PM As String
    Property TT_POSITIONPIXELS As String
    Property TT_POSSTATION As String
    Property TT_POSSTATIONID As String
    Property TT_POSTALCODE As String
    Property TT_PRACTICEMODE As String
    Property TT_PRACTICEMODEDISABLED As String
    Property TT_PRACTICEMODEENABLED As String
    Property TT_PREAUTH As String
    Property TT_PREAUTHORIZECARD As String
    Property TT_PREAUTHTRANSACTIONALREADYCAPTURED As String
    Property TT_PREFERREDSECTION As String
    Property TT_PREP As String
    Property TT_PREPPRINTER As String
    Property TT_PREPPRINTEROVERRIDEMESSAGE As String
    Property TT_PREPPRINTERS As String
    Property TT_PREPTICKETS As String
    Property TT_PRESSABUTTONTOCHANGETHECOLOR As String
    Property TT_PRESSSUBMITTOSPLITTHEORDER As String
    Property TT_PRESSTHEBUTTONTORESETTHECASHDRAWER As String
    Property TT_PRESSTHEBUTTONTORUNTHEENDOFDAY As String
    Property TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST As String
    Property TT_PRESSTOCHANGE As String
    Property TT_PRESSTOCHANGEORDERTYPE As String
    Property TT_PRESSTOSELECT As String
    Property TT_PREVIOUSSTARTAMOUNT As String
    Property TT_PREVIOUSVALUE As String
    Property TT_PRICE As String
    Property TT_PRICECHANGE As String
    Property TT_PRICECHANGES As String
    Property TT_PRINT As String
    Property TT_PRINTCONFIRMATION As String
    Property TT_PRINTERS As String
    Property TT_PRINTFISCALTICKET As String
    Property TT_PRINTRECEIPT As String
    Property TT_PRINTSIGNATURESLIP As String
    Property TT_PRINTSTATUS As String
    Property TT_PRINTSUMMARY As String
    Property TT_PROCESSINGFEEMESSAGE As String
    Property TT_PROCESSTRANSACTION As String
    Property TT_PURCHASEDFROM As String
    Property TT_QRCODE As String
    Property TT_QUANTITY As String
    Property TT_RATE As String
    Property TT_READYTIME As String
    Property TT_REASON As String
    Property TT_REBOOTWINDOWS As String
    Property TT_RECALL As String
    Property TT_RECALLORDER As String
    Property TT_RECEIPT As String
    Property TT_RECEIPTPRINTER As String
    Property TT_RECEIVED As String
    Property TT_RECEIVEINVENTORY As String
    Property TT_RECENTCALLS As String
    Property TT_RECIPES As String
    Property TT_RECIPIENT As String
    Property TT_REDEEMED As String
    Property TT_REDEMPTIONHISTORY As String
    Property TT_REFRESH As String
    Property TT_REFUND As String
    Property TT_REFUNDCONFIRMATION As String
    Property TT_REFUNDCONFIRMATIONMESSAGE As String
    Property TT_REFUNDS As String
    Property TT_REGION As String
    Property TT_REGISTEREDDEVICES As String
    Property TT_REGULARMENU As String
    Property TT_REGULARPRICE As String
    Property TT_REMAINING As String
    Property TT_REMAININGAMOUNT As String
    Property TT_REMAININGBALANCE As String
    Property TT_REMOVEFROMLIST As String
    Property TT_REMOVEITEM As String
    Property TT_REORDER As String
    Property TT_REPORTS As String
    Property TT_REPRINTPREP As String
    Property TT_REQUIRED As String
    Property TT_RESERVATIONDATE As String
    Property TT_RESERVATIONID As String
    Property TT_RESERVATIONS As String
    Property TT_RESERVATIONSENDDATE As String
    Property TT_RESERVATIONSSTARTDATE As String
    Property TT_RESETCASHDRAWER As String
    Property TT_RESETDRAWER As String
    Property TT_RESETREQUIRED As String
    Property TT_RESETTODEFAULTCOLORS As String
    Property TT_RETAIL As String
    Property TT_RETAILINVENTORYVERIFICATION As String
    Property TT_RETAILITEMS As String
    Property TT_RETRIEVINGFOLIOS As String
    Property TT_RETURNTOINVENTORY As String
    Property TT_RETURNTOINVENTORYMESSAGE As String
    Property TT_RETURNTOORDER As String
    Property TT_REWARDS As String
    Property TT_REWARDSAPPSCANTHEQRCODE As String
    Property TT_REWARDSCARD As String
    Property TT_ROOM As String
    Property TT_ROOMCHARGE As String
    Property TT_ROOMNAME As String
    Property TT_ROOMSETTINGS As String
    Property TT_ROUTE As String
    Property TT_RUNENDOFDAY As String
    Property TT_SALE As String
    Property TT_SALESTODATE As String
    Property TT_SALESTOTAL As String
    ''' <summary>
    ''' TT_SAVE, TT_SAVEANDDONOTSHOWAGAIN, TT_SAVEANYWAYOVERWRITECHANGES and TT_SAVECHANGES are four
    ''' distinct texts. Renaming any one of them breaks every class that implements it.
    ''' </summary>
    Property TT_SAVE As String
    Property TT_SAVEANDDONOTSHOWAGAIN As String
    Property TT_SAVEANYWAYOVERWRITECHANGES As String
    Property TT_SAVECHANGES As String
    Property TT_SAVENOTES As String
    Property TT_SAVEPAYMENT As String
    Property TT_SCALEWEIGHT As String
    Property TT_SCANTHEBARCODEORENTERTHEORDERNUMBER As String
    Property TT_SCANTHEEMPLOYEEBADGE As String
    Property TT_SCHEDULE As String
    Property TT_SCHEDULED As String
    Property TT_SEARCH As String
    Property TT_SEARCHBYITEM As String
    Property TT_SEARCHBYNAME As String
    Property TT_SEARCHBYORDERNUMBER As String
    Property TT_SEARCHBYPLU As String
    Property TT_SEARCHBYSKU As String
    Property TT_SEARCHMENUITEMS As String
    Property TT_SEARCHRESULTSCLEARED As String
    Property TT_SEATED As String
    Property TT_SELECTABEVERAGEFOREACHGUEST As String
    Property TT_SELECTACALLER As String
    Property TT_SELECTACASHDRAWER As String
    Property TT_SELECTACOLOR As String
    Property TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY As String
    Property TT_SELECTADISCOUNT As String
    Property TT_SELECTAMOUNT As String
    Property TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW As String
    Property TT_SELECTASTORE As String
    Property TT_SELECTAUNIQUESTATIONID As String
    Property TT_SELECTAUNIQUETABLETID As String
    Property TT_SELECTEDDATE As String
    Property TT_SELECTMODIFIERSFOR As String
    Property TT_SELECTTHEACCOUNTLIMIT As String
    Property TT_SELECTTHEBIRTHDAY As String
    Property TT_SELECTTHECASHDRAWER As String
    Property TT_SELECTTHECATEGORY As String
    Property TT_SELECTTHECURRENCY As String
    Property TT_SELECTTHECUSTOMER As String
    Property TT_SELECTTHECUSTOMERACCOUNT As String
    Property TT_SELECTTHEDRAWERTOADDANEWCASHDROP As String
    Property TT_SELECTTHEDRIVER As String
    Property TT_SELECTTHEDRIVERTOTRANSFERORDER As String
    Property TT_SELECTTHEFOLIO As String
    Property TT_SELECTTHEJOBTYPETOCLOCKIN As String
    Property TT_SELECTTHELOOKUPMETHOD As String
    Property TT_SELECTTHEMENUCATEGORY As String
    Property TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER As String
    ''' <summary>
    ''' TT_SELECTTHENUMBEROFTIMESTOSPLIT and TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER overlap in
    ''' name but are two members. Each must be filled, and a caller must name the one it wants.
    ''' </summary>
    Property TT_SELECTTHENUMBEROFTIMESTOSPLIT As String
    Property TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER As String
    Property TT_SELECTTHEORDER As String
    Property TT_SELECTTHEORDERSTOCOMBINE As String
    Property TT_SELECTTHEORDERTYPE As String
    Property TT_SELECTTHEPAYMENTMETHOD As String
    Property TT_SELECTTHEREASON As String
    Property TT_SelectTheReasonToVoidOrder As String
    Property TT_SELECTTHERECIPE As String
    Property TT_SELECTTHERECIPIENT As String
    Property TT_SELECTTHEREFUNDMETHOD As String
    Property TT_SELECTTHERESERVATION As String
    ''' <summary>
    ''' These three transfer prompts, ending in TRANSFER, TRANSFERORDER and TRANSFERTHEORDER, are
    ''' separate members. Filling one leaves the other two unchanged.
    ''' </summary>
    Property TT_SELECTTHESERVERTOTRANSFER As String
    Property TT_SELECTTHESERVERTOTRANSFERORDER As String
    Property TT_SELECTTHESERVERTOTRANSFERTHEORDER As String
    Property TT_SELECTTHESPLITMETHOD As String
    Property TT_SELECTTHESTATIONID As String
    Property TT_SELECTTHETABLE As String
    Property TT_SELECTTHETABLESTATUSFORORDER As String
    Property TT_SELECTTHETABLETID As String
    Property TT_SELECTTHETIME As String
    Property TT_SELECTTHEVERIFICATIONMETHOD As String
    Property TT_SELECTTHEVOIDREASON As String
    Property TT_SELECTTODAYWEATHER As String
    Property TT_SENDEMAIL As String
    Property TT_SENDER As String
    Property TT_SENDMESSAGE As String
    Property TT_SENDOUT As String
    Property TT_SENDRECEIPTTOMOBILEPHONE As String
    Property TT_SENDSMS As String
    Property TT_SENDTOPREP As String
    Property TT_SERIALNUMBER As String
    Property TT_SERIALNUMBERLOOKUP As String
    Property TT_SERVER As String
    Property TT_SERVERBANK As String
    Property TT_SERVERLIABILITIES As String
    Property TT_SERVERSALESREPORT As String
    Property TT_SETORDERSTARTTIME As String
    Property TT_SETRESERVATIONDATE As String
    Property TT_SETTINGS As String
    Property TT_SETTLE As String
    Property TT_SETTLEBUTTONVISIBLE As String
    Property TT_SETTLECASH As String
    Property TT_SETTLECREDIT As String
    Property TT_SETTLED As String
    Property TT_SETTLEDORDERSCOUNT As String
    Property TT_SETTLEDORDERSTOTAL As String
    Property TT_SETTLEORDER As String
    Property TT_SETTLEORDERCONFIRMATION As String
    Property TT_SETTLEORDERCONFIRMATIONMESSAGE As String
    Property TT_SETTLEVOIDORTRANSFER As String
    Property TT_SHORTCUTS As String
    Property TT_SHOWALL As String
    Property TT_SHOWEDITCONTROLS As String
    Property TT_SHOWGRID As String
    Property TT_SHOWMODIFIERS As String
    Property TT_SHOWNAME As String
    Property TT_SHUTDOWN As String
    Property TT_SHUTDOWNCONFIRMATION As String
    Property TT_SHUTDOWNPOS As String
    Property TT_SHUTDOWNWINDOWS As String
    Property TT_SIGNATURE As String
    Property TT_SIGNATUREIMAGE As String
    Property TT_SIGNATURESLIP As String
    Property TT_SIGNUP As String
    Property TT_SMS As String
    Property TT_SOLDBY As String
    Property TT_SORT As String
    Property TT_SPECIALPRICE As String
    Property TT_SPLIT As String
    Property TT_SPLITBYGUEST As String
    Property TT_SPLITBYITEM As String
    Property TT_SPLITEVEN As String
    Property TT_SPLITORDERBYGUESTCONFIRMATION As String
    Property TT_SPLITORDERBYITEM As String
    Property TT_STARTAMOUNT As String
    Property TT_STARTAUTOMATICALLYWITHWINDOWS As String
    Property TT_STARTDATE As String
    Property TT_STARTED As String
    Property TT_STARTEDBY As String
    Property TT_STARTNEW As String
    Property TT_STARTNEWBARTAB As String
    Property TT_STARTNEWORDER As String
    Property TT_STARTNOW As String
    Property TT_STARTOVER As String
    Property TT_STARTTAB As String
    Property TT_STARTTIME As String
    Property TT_STAT As String
    Property TT_STATIONID As String
    Property TT_STATUS As String
    Property TT_STOPTIMER As String
    Property TT_STOPTIMERCANNOTRESTART As String
    Property TT_STOPTIMERCONFIRMATION As String
    Property TT_STOPTIMERS As String
    Property TT_STREET As String
    Property TT_STREETNUMBER As String
    Property TT_SUBHEADER As String
    Property TT_SUBJECT As String
    Property TT_SUBMIT As String
    Property TT_SUBMITANDSETTLE As String
    Property TT_SUBMITONLY As String
    Property TT_SUBMITORDERERROR As String
    Property TT_SUBMITSERIALNUMBERREQUEST As String
    Property TT_SUBSIDYAMOUNT As String
    Property TT_SUBTOTAL As String
    Property TT_SUMMARY As String
    Property TT_SURCHARGE As String
    Property TT_SURCHARGEDETAILS As String
    Property TT_SURCHARGES As String
    Property TT_SWIPE_CARD As String
    Property TT_SWIPECARD As String
    Property TT_SWIPECARDSTARTTRANSACTION As String
    Property TT_SWIPED As String
    Property TT_SWIPETHECARD As String
    Property TT_SWIPETHECARDORENTERTHECARDNUMBER As String
    Property TT_SWIPETHELOYALTYCARDORENTERTHENUMBER As String
    Property TT_SYSTEM As String
    Property TT_TAB As String
    Property TT_TABLE As String
    Property TT_TABLENAME As String
    Property TT_TABLENOTINUSEMESSAGE As String
    Property TT_TABLES As String
    Property TT_TABLESETTINGS As String
    Property TT_TABLESTATUS As String
    Property TT_TABLETID As String
    Property TT_TABLETSETTINGS As String
    Property TT_TABS As String
    Property TT_TAX As String
    Property TT_TAXABLE As String
    Property TT_TAXEXEMPT As String
    Property TT_TAXRATE As String
    Property TT_TAXSTATUS As String
    Property TT_THEME As String
    ''' <summary>
    ''' This and the following long members each hold a whole sentence as one plain String. The
    ''' contract offers no parameters, so any part that must vary is handled by the caller.
    ''' </summary>
    Property TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen As String
    Property TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST As String
    Property TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM As String
    Property TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO As String
    Property TT_Time As String
    Property TT_TIMEARRIVED As String
    Property TT_TIMECARD As String
    Property TT_TIMECLOCK As String
    Property TT_TIMESHEETACTIVITY As String
    Property TT_TIMESTARTED As String
    Property TT_TIPABLESALES As String
    Property TT_TIPABLESALESSUMMARY As String
    Property TT_TIPSEXCLUDEDMESSAGE As String
    Property TT_TIPSPERCENTAGE As String
    Property TT_TITLEBARFOREGROUND As String
    Property TT_TO As String
    Property TT_TOTAL As String
    Property TT_TOTALAMOUNT As String
    Property TT_TOTALINCLUDINGGRATUITY As String
    Property TT_TOTALSALES As String
    Property TT_TOTALSPENT As String
    Property TT_TRACKDATA As String
    Property TT_TRANSACTION As String
    ''' <summary>
    ''' TT_TRANSACTION_SUCCESSFUL here and TT_TRANSACTIONSUCCESSFUL further down are two members,
    ''' because underscores count in Visual Basic names while case does not.
    ''' </summary>
    Property TT_TRANSACTION_ERROR As String
    Property TT_TRANSACTION_SUCCESSFUL As String
    Property TT_TRANSACTIONAMOUNT As String
    Property TT_TRANSACTIONBUTTONS As String
    Property TT_TRANSACTIONBUTTONSBACKGROUND As String
    Property TT_TRANSACTIONCOMPLETE As String
    Property TT_TRANSACTIONDETAILS As String
    Property TT_TRANSACTIONHISTORY As String
    ''' <summary>
    ''' TT_TransactionId and TT_ENTERTHETransactionId are separate members, and neither is derived
    ''' from the other.
    ''' </summary>
    Property TT_TransactionId As String
    Property TT_TRANSACTIONINPROGRESS As String
    Property TT_TRANSACTIONLOG As String
    Property TT_TRANSACTIONLOGTHISPOSONLY As String
    Property TT_TRANSACTIONRESULTS As String
    Property TT_TRANSACTIONS As String
    Property TT_TRANSACTIONS_PROCESSED_USING As String
    Property TT_TRANSACTIONSAVED As String
    Property TT_TRANSACTIONSCOUNT As String
    Property TT_TRANSACTIONSUCCESSFUL As String
    Property TT_TRANSACTIONTYPE As String
    Property TT_TRANSFER As String
    Property TT_TRANSFERDRIVER As String
    Property TT_TRANSFERSERVER As String
    Property TT_TRYAGAIN As String
    Property TT_TURNOFFAUTOMATICSTARTUP As String
    Property TT_TURNOFFPRACTICEMODE As String
    Property TT_TURNONAUTOMATICSTARTUP As String
    Property TT_TURNONPRACTICEMODE As String
    Property TT_TYPE As String
    Property TT_UNBLOCK As String
    Property TT_UNDOCHANGES As String
    Property TT_UNDOCHECKIN As String
    Property TT_UNDOCOMPITEM As String
    Property TT_UNDOREFUND As String
    Property TT_UNDOREMOVEITEM As String
    Property TT_UNDOSPLIT As String
    Property TT_UNREAD As String
    Property TT_UPDATE As String
    Property TT_UPDATEORDER As String
    Property TT_UPDATERESERVATION As String
    Property TT_UPDATEROOM As String
    Property TT_UPDATESTATUS As String
    Property TT_UPDATEWEBSITE As String
    Property TT_UPTO As String
    Property TT_USEALTERNATEADDRESS As String
    Property TT_USEPRIMARYADDRESS As String
    Property TT_USER As String
    ''' <summary>
    ''' TT_UserId is mixed case. Writing TT_USERID reaches the same member.
    ''' </summary>
    Property TT_UserId As String
    Property TT_USERNAME As String
    Property TT_VERIFYANDSAVECARDINFO As String
    Property TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN As String
    Property TT_VERYCOLD As String
    Property TT_VERYHOT As String
    Property TT_VIEWORDER As String
    Property TT_VIEWORDERS As String
    ''' <summary>
    ''' TT_VOICEAUTH is a short label, apart from TT_ENTERTHEVOICEAUTHORIZATIONCODE and
    ''' TT_CALLAVOICENUMBERFORAUTHORIZATION. Each of the three is its own String.
    ''' </summary>
    Property TT_VOICEAUTH As String
    Property TT_VOID As String
    Property TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN As String
    Property TT_VOIDDEPOSITCONFIRMATION As String
    Property TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY As String
    Property TT_VOIDORDER As String
    Property TT_VOIDS As String
    Property TT_VOIDSCOUNT As String
    Property TT_VOIDSTOTAL As String
    Property TT_VOIDTRANSACTION As String
    Property TT_VOIDTRANSACTIONCONFIRMATION As String
    Property TT_WAITINGFORDEVICE As String
    Property TT_WAITINGFORSERVICE As String
    Property TT_WAITINGLIST As String
    Property TT_WAITTIME As String
    Property TT_WALKEDOUT As String
    Property TT_WARNING As String
    Property TT_WARNINGTHISBARTABISPREAUTHORIZED As String
    ''' <summary>
    ''' TT_WEATHERIMAGEDESCRIPTION1 through TT_WEATHERIMAGEDESCRIPTION6 are six separate properties.
    ''' Code choosing by number maps each value itself, for example 4 to
    ''' TT_WEATHERIMAGEDESCRIPTION4, because there is no indexer.
    ''' </summary>
    Property TT_WEATHERIMAGEDESCRIPTION1 As String
    Property TT_WEATHERIMAGEDESCRIPTION2 As String
    Property TT_WEATHERIMAGEDESCRIPTION3 As String
    Property TT_WEATHERIMAGEDESCRIPTION4 As String
    Property TT_WEATHERIMAGEDESCRIPTION5 As String
    Property TT_WEATHERIMAGEDESCRIPTION6 As String
    Property TT_WEB As String
    Property TT_WEBORDER As String
    Property TT_WEBORDERSTATUS As String
    Property TT_WEBORDERUPDATE As String
    Property TT_WEBORDERUPDATEANDSENDSMS As String
    Property TT_WEBSTATUS As String
    Property TT_WELCOME As String
    Property TT_WINDOWSNAME As String
    Property TT_WINDOWSSTARTUP As String
    Property TT_YES As String
    Property TT_YOUARENOWCLOCKEDOUT As String
    Property TT_YOURRESERVATION As String
    Property TT_YOURTABLE As String
    Property TT_YOURTABLEISREADY As String
    ''' <summary>
    ''' TT_ZEROAUTH closes the alphabetical block. New entries sorted into the block keep that order
    ''' for readers.
    ''' </summary>
    Property TT_ZEROAUTH As String

    ''' <summary>
    ''' These three sit outside the alphabetical block but behave like every other TT_ property.
    ''' Implementers must supply them too.
    ''' </summary>
    Property TT_ACCEPTORDER As String
    ''' <summary>
    ''' TT_REJECTORDER matches TT_SELECTTHEREASONTOREJECTTHEORDER near the top in name only. The two
    ''' are independent members.
    ''' </summary>
    Property TT_REJECTORDER As String
    ''' <summary>
    ''' TT_MARKORDERREADY and TT_MARKTHEORDERREADY differ by one word, so Visual Basic keeps both. A
    ''' caller picking one by name gets only that text.
    ''' </summary>
    Property TT_MARKORDERREADY As String

End Interface
