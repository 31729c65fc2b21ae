' Holds the repository's observable state: the editor commands and flags, the cloud client and its
' settings, the current user and permission, and the settings objects and lookup lists. Each
' property setter compares the new value with its backing field, returns early when they are
' equal, stores the value and then calls OnPropertyChanged with the property's name. The
' constructor stores the data service client and subscribes the repository to four messenger
' messages. InitialSetup writes several of these properties directly, and SetCloudServiceClient
' reads CloudServiceSettings before it assigns CloudServiceClient. The editor helpers either send
' a LoadEditorMessage or clear the visibility flag, and the lookup lists are rebuilt on every
' read.
Imports LormeTia
Imports CloudClient
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports System.Windows.Input

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository


#Region "Edit Mode"
    ''' <summary>
    ''' PropertyChanged is raised only when a different command object is supplied. The shared
    ''' Equals compares references unless the command's type overrides Equals, so assigning the same
    ''' instance again raises nothing.
    ''' </summary>
    Public Property ShowMenuItemEditorCommand As ICommand Implements IRepository.ShowMenuItemEditorCommand
        Get
            Return _ShowMenuItemEditorCommand
        End Get
        Set(value As ICommand)
            If Equals(_ShowMenuItemEditorCommand, value) Then Return
            ' The field is written before OnPropertyChanged is called, so a handler that reads the
            ' property back sees the new command. Every setter here keeps this order, and
            ' reversing it would give handlers the old value.
            _ShowMenuItemEditorCommand = value
            ' NameOf ties the event's property name to the property itself, so renaming the
            ' property cannot leave bindings listening for an outdated name.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ShowMenuItemEditorCommand)))
        End Set
    End Property

    ''' <summary>
    ''' Works like ShowMenuItemEditorCommand. Replacing a command with Nothing counts as a change
    ''' and notifies, while Nothing replaced by Nothing does not.
    ''' </summary>
    Public Property HideEditorCommand As ICommand Implements IRepository.HideEditorCommand
        Get
            Return _HideEditorCommand
        End Get
        Set(value As ICommand)
            If Equals(_HideEditorCommand, value) Then Return
            _HideEditorCommand = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(HideEditorCommand)))
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup and HideEditor both write False here, and ShowMenuItemEditor does not touch the
    ''' flag. A True value has to come from some other assignment to this property.
    ''' </summary>
    Public Property RegularMenuItemEditorVisible As Boolean Implements IRepository.RegularMenuItemEditorVisible
        Get
            Return _RegularMenuItemEditorVisible
        End Get
        Set(value As Boolean)
            ' Boolean values are compared by value, so setting the current value again raises
            ' nothing.
            If _RegularMenuItemEditorVisible = value Then Return
            _RegularMenuItemEditorVisible = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(RegularMenuItemEditorVisible)))
        End Set
    End Property

    ''' <summary>
    ''' Neither InitialSetup nor HideEditor sets IsEditMode, so it keeps its value across a setup
    ''' run and across hiding the editor.
    ''' </summary>
    Public Property IsEditMode As Boolean Implements IRepository.IsEditMode
        Get
            Return _IsEditMode
        End Get
        Set(value As Boolean)
            If _IsEditMode = value Then Return
            _IsEditMode = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(IsEditMode)))
        End Set
    End Property

    ''' <summary>
    ''' rowGuid is forwarded without any check, so Guid.Empty is sent exactly like a real row.
    ''' EditorType is fixed to RegularMenuItem, so this method cannot request any other editor type.
    ''' </summary>
    Private Sub ShowMenuItemEditor(rowGuid As Guid)

        Try
            ' Send runs every registered LoadEditorMessage handler before it returns. The
            ' messenger holds recipients weakly, so if none is registered or alive, nothing
            ' happens and no error is raised. This method only sends the message and leaves
            ' RegularMenuItemEditorVisible untouched.
            WeakReferenceMessenger.Default.Send(Of LoadEditorMessage)(New LoadEditorMessage() With {
                                                 .RowGuid = rowGuid,
                                                 .EditorType = EditorType.RegularMenuItem})

        Catch ex As Exception
            ' Exceptions are logged and swallowed, including those thrown by a recipient's
            ' handler, so the caller cannot tell that the editor failed to load.
            ErrorLog.WriteErrorLog(ex, NameOf(ShowMenuItemEditor))
        End Try

    End Sub

    ''' <summary>
    ''' Hides the editor only by clearing RegularMenuItemEditorVisible. Unlike ShowMenuItemEditor,
    ''' it sends nothing to LoadEditorMessage recipients.
    ''' </summary>
    Private Sub HideEditor()

        Try
            ' PropertyChanged fires only if the editor was visible, so calling this when already
            ' hidden does nothing. Handlers of that event run inside this Try, and their
            ' exceptions are logged here rather than passed up.
            Me.RegularMenuItemEditorVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(HideEditor))
        End Try


    End Sub
#End Region

#Region "Lookup Lists"
    ''' <summary>
    ''' Builds positions 1 through 100 inclusive, which is 100 entries, with Description and Value
    ''' taken from the same number. Any failure is logged and Nothing is returned instead of a list.
    ''' </summary>
    Private Function GetButtonPositionValueList() As List(Of DescriptionIntegerValuePair)

        Try

            Dim list = New List(Of DescriptionIntegerValuePair)
            ' The bounds are fixed at 1 and 100, so the loop always runs exactly 100 times. For i
            ' = 7, the seventh entry is built with Description 7 and Value 7.
            For i As Integer = 1 To 100

                list.Add(New DescriptionIntegerValuePair With {.Description = i, .Value = i})
            Next

            Return list

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetButtonPositionValueList))
            ' Returning Nothing means a binding to ButtonPositionValueList receives Nothing rather
            ' than an empty list when building fails.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Both bounds are inclusive, so (3, 5) gives 3, 4 and 5. If minimumValue is greater than
    ''' maximumValue, the loop never runs and an empty list is returned rather than Nothing. Nothing
    ''' comes back only after an exception has been logged.
    ''' </summary>
    Public Function NumericRangeValueList(minimumValue As Integer, maximumValue As Integer) As List(Of DescriptionIntegerValuePair) Implements IRepository.NumericRangeValueList

        Try
            Dim valueList = New List(Of DescriptionIntegerValuePair)

            ' Values step by 1 from minimumValue upward. For example, (-2, 1) gives -2, -1, 0 and
            ' 1, which is four entries, and equal bounds such as (5, 5) give a single entry.
            For i As Integer = minimumValue To maximumValue

                valueList.Add(New DescriptionIntegerValuePair With {.Description = i, .Value = i})
            Next

            Return valueList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(NumericRangeValueList))
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Each read builds a new list, so two reads never return the same instance. Changes made to a
    ''' returned list are not kept. No change notification exists for this property because the
    ''' content never varies.
    ''' </summary>
    Public ReadOnly Property ButtonPositionValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.ButtonPositionValueList
        Get
            ' The getter calls GetButtonPositionValueList on every read. A failure therefore
            ' returns Nothing for that read only, and the next read builds the list again.
            Return GetButtonPositionValueList()
        End Get

    End Property

#End Region


    ''' <summary>
    ''' The start hands in the data service client, made from the saved connection setting.
    ''' </summary>
    Public Sub New(Optional httpClient As HttpClientAPI.Repository = Nothing)
        ' The argument is stored without a check, including Nothing when it is omitted.
        ' InitialSetup reads its first settings through HttpClient, so setup depends on the client
        ' given here.
        _HttpClient = httpClient
        ' The user, permission, cash drawer and language messages reach the handlers of Repository.MessageHandlers.
        WeakReferenceMessenger.Default.Register(Of Repository, UserLoggedInMessage)(Me, AddressOf UserLoggedIn)
        ' Each Register call ties Me to one message type. The messenger passes Me back as each
        ' handler's first argument and holds the repository only weakly, so registration does not
        ' keep it alive. Registering the same message type twice for one recipient throws.
        WeakReferenceMessenger.Default.Register(Of Repository, UserPermissionUpdatedMessage)(Me, AddressOf UserPermissionUpdated)
        ' The handler ignores the message's contents and calls UpdateUserCashDrawerAssignment, so
        ' this message works purely as a trigger.
        WeakReferenceMessenger.Default.Register(Of Repository, UpdateUserCashDrawerMessage)(Me, AddressOf UpdateUserCashAssignment)
        ' All four handlers are Async Subs. Send therefore returns to the sender once a handler
        ' reaches its first await, and exceptions raised after that point never reach the sender.
        WeakReferenceMessenger.Default.Register(Of Repository, UpdateTranslationsMessage)(Me, AddressOf TranslationsUpdateRequested)
    End Sub

    ''' <summary>
    ''' This property is read-only and raises no change notification. Its value comes only from
    ''' assignments to _HttpClient inside the class.
    ''' </summary>
    Public ReadOnly Property HttpClient As HttpClientAPI.Repository Implements IRepository.HttpClient
        Get
            Return _HttpClient
        End Get
    End Property

#Region "Cashered Client Service"

    ''' <summary>
    ''' Equality here is the ClientLibrary type's own Equals. Unless it overrides Equals, assigning
    ''' any other instance counts as a change and notifies.
    ''' </summary>
    Public Property CloudServiceClient As CloudClient.ClientLibrary Implements IRepository.CloudServiceClient
        Get
            ' SetCloudServiceClient assigns this only after client.InitialSetup has finished
            ' without throwing, so listeners never receive a client whose setup failed. When no
            ' client is built, the previous value stays in place.
            Return _CloudServiceClient
        End Get
        Set(value As CloudClient.ClientLibrary)
            If Equals(_CloudServiceClient, value) Then Return
            _CloudServiceClient = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CloudServiceClient)))
        End Set
    End Property

    ''' <summary>
    ''' SetCloudServiceClient reads url, GiftCardsEnabled and LoyaltyCardsEnabled from this
    ''' property. It builds no client when the settings are Nothing, when url is empty, or when both
    ''' flags are False. For example, a url with only LoyaltyCardsEnabled True still gets a client.
    ''' </summary>
    Public Property CloudServiceSettings As CloudServiceSettingsInfo Implements IRepository.CloudServiceSettings
        Get
            Return _CloudServiceSettings
        End Get
        Set(value As CloudServiceSettingsInfo)
            ' Replacing the settings here does not rebuild CloudServiceClient. The client is made
            ' only when SetCloudServiceClient runs, which InitialSetup does after it awaits
            ' GetCloudServiceSettings.
            If Equals(_CloudServiceSettings, value) Then Return
            _CloudServiceSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CloudServiceSettings)))
        End Set
    End Property

#End Region

#Region "Observable Properties"

    Public Property CurrentUser As User Implements IRepository.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As User)
            ' The shared Equals accepts Nothing on either side. Nothing replaced by Nothing is no
            ' change, and Nothing replaced by an object is a change. If User overrides Equals,
            ' that override decides what counts as a change.
            If Equals(_CurrentUser, value) Then Return
            _CurrentUser = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CurrentUser)))
        End Set
    End Property


    ''' <summary>
    ''' CurrentPermission and CurrentUser are independent properties with separate notifications.
    ''' Setting one neither updates nor notifies the other.
    ''' </summary>
    Public Property CurrentPermission As Permission Implements IRepository.CurrentPermission
        Get
            Return _CurrentPermission
        End Get
        Set(value As Permission)
            If Equals(_CurrentPermission, value) Then Return
            _CurrentPermission = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CurrentPermission)))
        End Set
    End Property

    ''' <summary>
    ''' List(Of T) does not override Equals, so this check compares references. Adding items to the
    ''' current list and assigning it back raises nothing, while a new list holding the same items
    ''' raises PropertyChanged. The same holds for every List property below.
    ''' </summary>
    Public Property StoreMessages As List(Of StoreMessage) Implements IRepository.StoreMessages
        Get
            ' The getter returns the stored list itself, so changes a caller makes to it alter the
            ' repository's data without any notification.
            Return _StoreMessages
        End Get
        Set(value As List(Of StoreMessage))
            If Equals(_StoreMessages, value) Then Return
            _StoreMessages = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(StoreMessages)))
        End Set
    End Property

    Public Property AgeVerificationMethods As List(Of AgeVerificationMethod) Implements IRepository.AgeVerificationMethods
        Get
            Return _AgeVerificationMethods
        End Get
        Set(value As List(Of AgeVerificationMethod))
            If Equals(_AgeVerificationMethods, value) Then Return
            _AgeVerificationMethods = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(AgeVerificationMethods)))
        End Set
    End Property

    Public Property TableStatusDefinitions As List(Of TableStatusDefinition) Implements IRepository.TableStatusDefinitions
        Get
            Return _TableStatusDefinitions
        End Get
        Set(value As List(Of TableStatusDefinition))
            If Equals(_TableStatusDefinitions, value) Then Return
            _TableStatusDefinitions = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TableStatusDefinitions)))
        End Set
    End Property

    ''' <summary>
    ''' Whether a new settings object with equal contents counts as a change depends on
    ''' RewardsServiceSettings overriding Equals. Without an override, any other instance notifies,
    ''' and so does replacing Nothing with an object.
    ''' </summary>
    Public Property RewardsServiceSettings As RewardsServiceSettings Implements IRepository.RewardsServiceSettings
        Get
            Return _RewardsServiceSettings
        End Get
        Set(value As RewardsServiceSettings)
            If Equals(_RewardsServiceSettings, value) Then Return
            _RewardsServiceSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(RewardsServiceSettings)))
        End Set
    End Property

    Public Property DeliveryMapSettings As DeliveryMapSettings Implements IRepository.DeliveryMapSettings
        Get
            Return _DeliveryMapSettings
        End Get
        Set(value As DeliveryMapSettings)
            If Equals(_DeliveryMapSettings, value) Then Return
            _DeliveryMapSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(DeliveryMapSettings)))
        End Set
    End Property

    ''' <summary>
    ''' Entries are Integer?, so individual items may be Nothing, and readers must allow for that.
    ''' </summary>
    Public Property LanguagesInUse As List(Of Integer?) Implements IRepository.LanguagesInUse
        Get
            Return _LanguagesInUse
        End Get
        Set(value As List(Of Integer?))
            ' As with the other lists, a fresh list with equal contents still counts as a change.
            ' For example, {1, Nothing, 3} replaced by a new {1, Nothing, 3} raises
            ' PropertyChanged.
            If Equals(_LanguagesInUse, value) Then Return
            _LanguagesInUse = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(LanguagesInUse)))
        End Set
    End Property

    Public Property RefundReasons As List(Of RefundReason) Implements IRepository.RefundReasons
        Get
            Return _RefundReasons
        End Get
        Set(value As List(Of RefundReason))
            If Equals(_RefundReasons, value) Then Return
            _RefundReasons = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(RefundReasons)))
        End Set
    End Property

    Public Property NoSaleReasons As List(Of NoSaleReason) Implements IRepository.NoSaleReasons
        Get
            Return _NoSaleReasons
        End Get
        Set(value As List(Of NoSaleReason))
            If Equals(_NoSaleReasons, value) Then Return
            _NoSaleReasons = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(NoSaleReasons)))
        End Set
    End Property

    Public Property MiniReportHeaderText As MiniReportHeaderText Implements IRepository.MiniReportHeaderText
        Get
            Return _MiniReportHeaderText
        End Get
        Set(value As MiniReportHeaderText)
            If Equals(_MiniReportHeaderText, value) Then Return
            _MiniReportHeaderText = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(MiniReportHeaderText)))
        End Set
    End Property

    Public Property CustomerAccounts As List(Of CustomerAccount) Implements IRepository.CustomerAccounts
        Get
            Return _CustomerAccounts
        End Get
        Set(value As List(Of CustomerAccount))
            If Equals(_CustomerAccounts, value) Then Return
            _CustomerAccounts = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CustomerAccounts)))
        End Set
    End Property

    Public Property TransactionTypes As List(Of TransactionType) Implements IRepository.TransactionTypes
        Get
            Return _TransactionTypes
        End Get
        Set(value As List(Of TransactionType))
            If Equals(_TransactionTypes, value) Then Return
            _TransactionTypes = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TransactionTypes)))
        End Set
    End Property

    Public Property ForeignCurrencies As List(Of ForeignCurrency) Implements IRepository.ForeignCurrencies
        Get
            Return _ForeignCurrencies
        End Get
        Set(value As List(Of ForeignCurrency))
            If Equals(_ForeignCurrencies, value) Then Return
            _ForeignCurrencies = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ForeignCurrencies)))
        End Set
    End Property

    Public Property PermissionMapListAll As List(Of PermissionMapping) Implements IRepository.PermissionMapListAll
        Get
            Return _PermissionMapListAll
        End Get
        Set(value As List(Of PermissionMapping))
            If Equals(_PermissionMapListAll, value) Then Return
            _PermissionMapListAll = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(PermissionMapListAll)))
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup awaits GetPermissionsList before GetPermissionsMap, one after the other, so
    ''' those two loads never overlap during setup.
    ''' </summary>
    Public Property PermissionsListAll As List(Of Permission) Implements IRepository.PermissionsListAll
        Get
            Return _PermissionsListAll
        End Get
        Set(value As List(Of Permission))
            If Equals(_PermissionsListAll, value) Then Return
            _PermissionsListAll = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(PermissionsListAll)))
        End Set
    End Property

    Public Property OrderTypes As List(Of OrderType) Implements IRepository.OrderTypes
        Get
            Return _OrderTypes
        End Get
        Set(value As List(Of OrderType))
            If Equals(_OrderTypes, value) Then Return
            _OrderTypes = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(OrderTypes)))
        End Set
    End Property

    ''' <summary>
    ''' GetUsers is one of the six loads that InitialSetup skips when skipRequired is True, which is
    ''' the value the parameterless InitialSetup overload passes.
    ''' </summary>
    Public Property Users As List(Of User) Implements IRepository.Users
        Get
            Return _Users
        End Get
        Set(value As List(Of User))
            If Equals(_Users, value) Then Return
            _Users = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Users)))
        End Set
    End Property

    Public Property LanguageList As List(Of Language) Implements IRepository.LanguageList
        Get
            Return _LanguageList
        End Get
        Set(value As List(Of Language))
            If Equals(_LanguageList, value) Then Return
            _LanguageList = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(LanguageList)))
        End Set
    End Property

    Public Property CustomerTypesList As List(Of CustomerType) Implements IRepository.CustomerTypesList
        Get
            Return _CustomerTypesList
        End Get
        Set(value As List(Of CustomerType))
            If Equals(_CustomerTypesList, value) Then Return
            _CustomerTypesList = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CustomerTypesList)))
        End Set
    End Property

    Public Property DeliveryZones As List(Of DeliveryZone) Implements IRepository.DeliveryZones
        Get
            Return _DeliveryZones
        End Get
        Set(value As List(Of DeliveryZone))
            If Equals(_DeliveryZones, value) Then Return
            _DeliveryZones = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(DeliveryZones)))
        End Set
    End Property

    Public Property Discounts As List(Of Discount) Implements IRepository.Discounts
        Get
            Return _Discounts
        End Get
        Set(value As List(Of Discount))
            If Equals(_Discounts, value) Then Return
            _Discounts = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Discounts)))
        End Set
    End Property

    Public Property DiscountAssignments As List(Of DiscountAssignment) Implements IRepository.DiscountAssignments
        Get
            Return _DiscountAssignments
        End Get
        Set(value As List(Of DiscountAssignment))
            If Equals(_DiscountAssignments, value) Then Return
            _DiscountAssignments = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(DiscountAssignments)))
        End Set
    End Property

    Public Property Taxes As List(Of Tax) Implements IRepository.Taxes
        Get
            Return _Taxes
        End Get
        Set(value As List(Of Tax))
            If Equals(_Taxes, value) Then Return
            _Taxes = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Taxes)))
        End Set
    End Property

    Public Property RemovedItemReasons As List(Of RemovedItemReason) Implements IRepository.RemovedItemReasons
        Get
            Return _RemovedItemReasons
        End Get
        Set(value As List(Of RemovedItemReason))
            If Equals(_RemovedItemReasons, value) Then Return
            _RemovedItemReasons = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(RemovedItemReasons)))
        End Set
    End Property

    ''' <summary>
    ''' Adding or removing seating charts raises CollectionChanged on the collection itself. This
    ''' setter notifies only when the whole collection instance is replaced, so a binding needs both
    ''' notifications to follow every change.
    ''' </summary>
    Public Property SeatingCharts As ObservableCollection(Of SeatingChart) Implements IRepository.SeatingCharts
        Get
            Return _SeatingCharts
        End Get
        Set(value As ObservableCollection(Of SeatingChart))
            If Equals(_SeatingCharts, value) Then Return
            _SeatingCharts = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(SeatingCharts)))
        End Set
    End Property

    ''' <summary>
    ''' SeatingChartDetails is a separate list from SeatingCharts. Replacing either one does not
    ''' notify for the other.
    ''' </summary>
    Public Property SeatingChartDetails As List(Of SeatingChartDetail) Implements IRepository.SeatingChartDetails
        Get
            Return _SeatingChartDetails
        End Get
        Set(value As List(Of SeatingChartDetail))
            If Equals(_SeatingChartDetails, value) Then Return
            _SeatingChartDetails = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(SeatingChartDetails)))
        End Set
    End Property

    Public Property EventPricing As List(Of EventPricing) Implements IRepository.EventPricing
        Get
            Return _EventPricing
        End Get
        Set(value As List(Of EventPricing))
            If Equals(_EventPricing, value) Then Return
            _EventPricing = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(EventPricing)))
        End Set
    End Property

    Public Property Translations As List(Of TranslationsReference) Implements IRepository.Translations
        Get
            Return _Translations
        End Get
        Set(value As List(Of TranslationsReference))
            If Equals(_Translations, value) Then Return
            _Translations = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Translations)))
        End Set
    End Property

    Public Property KeyboardMapList As List(Of KeyboardMap) Implements IRepository.KeyboardMapList
        Get
            Return _KeyboardMapList
        End Get
        Set(value As List(Of KeyboardMap))
            If Equals(_KeyboardMapList, value) Then Return
            _KeyboardMapList = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(KeyboardMapList)))
        End Set
    End Property

    ''' <summary>
    ''' Replacing ReceiptPrinterSettings notifies whenever the new object is not Equal to the old
    ''' one. Changes made to members of the stored object raise nothing here, and the same is true
    ''' for the other printer and slip settings below.
    ''' </summary>
    Public Property ReceiptPrinterSettings As ReceiptPrinterSettings Implements IRepository.ReceiptPrinterSettings
        Get
            Return _ReceiptPrinterSettings
        End Get
        Set(value As ReceiptPrinterSettings)
            If Equals(_ReceiptPrinterSettings, value) Then Return
            _ReceiptPrinterSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ReceiptPrinterSettings)))
        End Set
    End Property

    Public Property PrepPrinterSettings As PrepPrinterSettings Implements IRepository.PrepPrinterSettings
        Get
            Return _PrepPrinterSettings
        End Get
        Set(value As PrepPrinterSettings)
            If Equals(_PrepPrinterSettings, value) Then Return
            _PrepPrinterSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(PrepPrinterSettings)))
        End Set
    End Property

    Public Property LabelPrinterSettings As LabelPrinterSettings Implements IRepository.LabelPrinterSettings
        Get
            Return _LabelPrinterSettings
        End Get
        Set(value As LabelPrinterSettings)
            If Equals(_LabelPrinterSettings, value) Then Return
            _LabelPrinterSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(LabelPrinterSettings)))
        End Set
    End Property

    Public Property LabelPrinterDeviceSettings As List(Of LabelPrinterDeviceSetting) Implements IRepository.LabelPrinterDeviceSettings
        Get
            Return _LabelPrinterDeviceSettings
        End Get
        Set(value As List(Of LabelPrinterDeviceSetting))
            If Equals(_LabelPrinterDeviceSettings, value) Then Return
            _LabelPrinterDeviceSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(LabelPrinterDeviceSettings)))
        End Set
    End Property

    Public Property CreditCardSignatureSlipSettings As CreditCardSignatureSlipSettings Implements IRepository.CreditCardSignatureSlipSettings
        Get
            Return _CreditCardSignatureSlipSettings
        End Get
        Set(value As CreditCardSignatureSlipSettings)
            If Equals(_CreditCardSignatureSlipSettings, value) Then Return
            _CreditCardSignatureSlipSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CreditCardSignatureSlipSettings)))
        End Set
    End Property

    Public Property UiTransactionButtons As List(Of uiTransactionButton) Implements IRepository.UiTransactionButtons
        Get
            Return _UiTransactionButtons
        End Get
        Set(value As List(Of uiTransactionButton))
            If Equals(_UiTransactionButtons, value) Then Return
            _UiTransactionButtons = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(UiTransactionButtons)))
        End Set
    End Property

    Public Property PhoneFormatSettings As PhoneFormatSettings Implements IRepository.PhoneFormatSettings
        Get
            Return _PhoneFormatSettings
        End Get
        Set(value As PhoneFormatSettings)
            If Equals(_PhoneFormatSettings, value) Then Return
            _PhoneFormatSettings = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(PhoneFormatSettings)))
        End Set
    End Property

    Public Property InventoryItemAssignments As List(Of InventoryItemAssignment) Implements IRepository.InventoryItemAssignments
        Get
            Return _InventoryItemAssignments
        End Get
        Set(value As List(Of InventoryItemAssignment))
            If Equals(_InventoryItemAssignments, value) Then Return
            _InventoryItemAssignments = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(InventoryItemAssignments)))
        End Set
    End Property

    ''' <summary>
    ''' SetStylesAndTranslations awaits GetAppTheme and then GetTitleBar, one after the other.
    ''' InitialSetup with skipRequired True skips GetAppTheme but still awaits GetTitleBar.
    ''' </summary>
    Public Property AppTheme As AppTheme Implements IRepository.AppTheme
        Get
            Return _AppTheme
        End Get
        Set(value As AppTheme)
            If Equals(_AppTheme, value) Then Return
            _AppTheme = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(AppTheme)))
        End Set
    End Property

    Public Property TitleBar As TitleBar Implements IRepository.TitleBar
        Get
            Return _TitleBar
        End Get
        Set(value As TitleBar)
            If Equals(_TitleBar, value) Then Return
            _TitleBar = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TitleBar)))
        End Set
    End Property

    Public Property VoidReasons As List(Of VoidReason) Implements IRepository.VoidReasons
        Get
            Return _VoidReasons
        End Get
        Set(value As List(Of VoidReason))
            If Equals(_VoidReasons, value) Then Return
            _VoidReasons = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(VoidReasons)))
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup assigns this from HttpClient.GetString("MerchantId") after the three Boolean
    ''' settings and before any list load. Listeners therefore see it change before the lookup lists
    ''' start arriving.
    ''' </summary>
    Public Property MerchantId As String Implements IRepository.MerchantId
        Get
            Return _MerchantId
        End Get
        Set(value As String)
            ' An ordinal comparison is case-sensitive, so "ab" replaced by "AB" counts as a change
            ' and notifies. Nothing replaced by Nothing is treated as equal.
            If String.Equals(_MerchantId, value, StringComparison.Ordinal) Then Return
            _MerchantId = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(MerchantId)))
        End Set
    End Property


    ''' <summary>
    ''' InitialSetup sets StoreId right after MerchantId and before BusinessName, each in a separate
    ''' awaited call.
    ''' </summary>
    Public Property StoreId As String Implements IRepository.StoreId
        Get
            Return _StoreId
        End Get
        Set(value As String)
            ' Uses the same case-sensitive ordinal rule as MerchantId.
            If String.Equals(_StoreId, value, StringComparison.Ordinal) Then Return
            _StoreId = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(StoreId)))
        End Set
    End Property

    Public Property WordFilters As List(Of WordFilter) Implements IRepository.WordFilters
        Get
            Return _WordFilters
        End Get
        Set(value As List(Of WordFilter))
            If Equals(_WordFilters, value) Then Return
            _WordFilters = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(WordFilters)))
        End Set
    End Property

    Public Property OrderEventDefinitions As List(Of OrderEventDefinition) Implements IRepository.OrderEventDefinitions
        Get
            Return _OrderEventDefinitions
        End Get
        Set(value As List(Of OrderEventDefinition))
            If Equals(_OrderEventDefinitions, value) Then Return
            _OrderEventDefinitions = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(OrderEventDefinitions)))
        End Set
    End Property

    Public Property StreetsList As List(Of String) Implements IRepository.StreetsList
        Get
            Return _StreetsList
        End Get
        Set(value As List(Of String))
            If Equals(_StreetsList, value) Then Return
            _StreetsList = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(StreetsList)))
        End Set
    End Property

    Public Property CitiesList As List(Of String) Implements IRepository.CitiesList
        Get
            Return _CitiesList
        End Get
        Set(value As List(Of String))
            If Equals(_CitiesList, value) Then Return
            _CitiesList = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CitiesList)))
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type, so the getter returns a copy and this property can never hold Nothing.
    ''' Changing the returned value does not affect the stored one.
    ''' </summary>
    Public Property BusinessDayStartTime As Date Implements IRepository.BusinessDayStartTime
        Get
            Return _BusinessDayStartTime
        End Get
        Set(value As Date)
            ' Date equality compares ticks only. A value that differs only in Kind, such as Local
            ' versus Utc with the same ticks, counts as unchanged and raises nothing.
            If Date.Equals(_BusinessDayStartTime, value) Then Return
            _BusinessDayStartTime = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(BusinessDayStartTime)))
        End Set
    End Property

    Public Property PriceRules As List(Of PriceRule) Implements IRepository.PriceRules
        Get
            Return _PriceRules
        End Get
        Set(value As List(Of PriceRule))
            If Equals(_PriceRules, value) Then Return
            _PriceRules = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(PriceRules)))
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup assigns this from HttpClient.GetBool("TableStatusEnabled") as its first awaited
    ''' step. If the stored value already matches what is fetched, for example False over False, no
    ''' PropertyChanged is raised.
    ''' </summary>
    Public Property TableStatusEnabled As Boolean Implements IRepository.TableStatusEnabled
        Get
            Return _TableStatusEnabled
        End Get
        Set(value As Boolean)
            If _TableStatusEnabled = value Then Return
            _TableStatusEnabled = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TableStatusEnabled)))
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup reads this setting straight after TableStatusEnabled. Each fetch is awaited in
    ''' turn, so ShowSubmitConfirmation changes only after TableStatusEnabled has been set.
    ''' </summary>
    Public Property ShowSubmitConfirmation As Boolean Implements IRepository.ShowSubmitConfirmation
        Get
            Return _ShowSubmitConfirmation
        End Get
        Set(value As Boolean)
            If _ShowSubmitConfirmation = value Then Return
            _ShowSubmitConfirmation = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(ShowSubmitConfirmation)))
        End Set
    End Property

#End Region

End Class
