' Holds the bindable state of the manager view model: captions, flags, selected items, lists and
' commands. Each property keeps its value in a private backing field and raises a change
' notification only when the incoming value differs, so bound views refresh once per real change
' and not on every assignment. Text is compared ordinally, Boolean and Integer values with =, and
' objects, collections and commands with the shared Object.Equals. Collections are replaced as
' whole instances; edits inside a current collection are reported by that ObservableCollection's
' own events and never pass through these setters. None of the setters reads or updates another
' property, so they can be assigned in any order.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports NormeVia.ViewModels.Base

Partial Public Class ManagerViewModel
    Inherits BaseViewModel

#Region "Properties"

    ''' <summary>
    ''' Raises a change only when the text differs by ordinal comparison, so "Drawer 1" and "drawer
    ''' 1" count as different and both trigger an update. Assigning Nothing over Nothing is ignored,
    ''' but assigning an empty string over Nothing counts as a change, because ordinal String.Equals
    ''' returns False when exactly one side is Nothing.
    ''' </summary>
    Public Property DrawerCountIDText() As String
        Get
            Return _DrawerCountIDText
        End Get
        Set(ByVal value As String)
            If String.Equals(_DrawerCountIDText, value, StringComparison.Ordinal) Then Return
            _DrawerCountIDText = value
            ' The field is written before the notification, so any handler that reads
            ' DrawerCountIDText while the event runs sees the new text rather than the old one.
            OnPropertyChanged(NameOf(DrawerCountIDText))
        End Set
    End Property

    ''' <summary>
    ''' Repeatedly assigning an identical version string, for example on each refresh, returns early
    ''' with no notification and no rebinding.
    ''' </summary>
    Public Property ProgramVersion() As String
        Get
            Return _ProgramVersion
        End Get
        Set(ByVal value As String)
            If String.Equals(_ProgramVersion, value, StringComparison.Ordinal) Then Return
            _ProgramVersion = value
            OnPropertyChanged(NameOf(ProgramVersion))
        End Set
    End Property
    ''' <summary>
    ''' The button caption is held as data so the view can change it at run time; rewriting the same
    ''' caption costs nothing in the view because of the early return.
    ''' </summary>
    Public Property ResetDrawerButtonText() As String
        Get
            Return _ResetDrawerButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_ResetDrawerButtonText, value, StringComparison.Ordinal) Then Return
            _ResetDrawerButtonText = value
            OnPropertyChanged(NameOf(ResetDrawerButtonText))
        End Set
    End Property
    ''' <summary>
    ''' Ordinal comparison means a caption that differs only by a trailing space, such as "On" and
    ''' "On ", still counts as a change and is sent to the view again.
    ''' </summary>
    Public Property DebugLogEnabledText() As String
        Get
            Return _DebugLogEnabledText
        End Get
        Set(ByVal value As String)
            If String.Equals(_DebugLogEnabledText, value, StringComparison.Ordinal) Then Return
            _DebugLogEnabledText = value
            OnPropertyChanged(NameOf(DebugLogEnabledText))
        End Set
    End Property

    ''' <summary>
    ''' Plain value comparison: if the flag is already True, assigning True again returns before the
    ''' field is written, so no PropertyChanged is raised and bound controls are not re-evaluated.
    ''' </summary>
    Public Property LoginEnableWindowsRebootButton As Boolean
        Get
            Return _LoginEnableWindowsRebootButton
        End Get
        Set(ByVal value As Boolean)
            If _LoginEnableWindowsRebootButton = value Then Return
            _LoginEnableWindowsRebootButton = value
            OnPropertyChanged(NameOf(LoginEnableWindowsRebootButton))
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from LoginEnableWindowsRebootButton; the two flags share no state, so enabling
    ''' one has no effect on the other.
    ''' </summary>
    Public Property LoginEnableWindowsShutdownButton As Boolean
        Get
            Return _LoginEnableWindowsShutdownButton
        End Get
        Set(ByVal value As Boolean)
            If _LoginEnableWindowsShutdownButton = value Then Return
            _LoginEnableWindowsShutdownButton = value
            OnPropertyChanged(NameOf(LoginEnableWindowsShutdownButton))
        End Set
    End Property
    ''' <summary>
    ''' The setter applies no rule about when ending a shift is allowed. It stores whatever the
    ''' caller assigns, and the notification lets a bound button's enabled state follow it.
    ''' </summary>
    Public Property EndShiftButtonEnabled() As Boolean
        Get
            Return _EndShiftButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _EndShiftButtonEnabled = value Then Return
            _EndShiftButtonEnabled = value
            OnPropertyChanged(NameOf(EndShiftButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' ShowDrawerCount, AssignCashDrawers and DrawerCountIDSelected are independent flags. Changing
    ''' one from False to True raises exactly one notification, and changing it back raises one
    ''' more.
    ''' </summary>
    Public Property ShowDrawerCount As Boolean
        Get
            Return _ShowDrawerCount
        End Get
        Set(ByVal value As Boolean)
            If _ShowDrawerCount = value Then Return
            _ShowDrawerCount = value
            OnPropertyChanged(NameOf(ShowDrawerCount))
        End Set
    End Property
    Public Property AssignCashDrawers As Boolean
        Get
            Return _AssignCashDrawers
        End Get
        Set(ByVal value As Boolean)
            If _AssignCashDrawers = value Then Return
            _AssignCashDrawers = value
            OnPropertyChanged(NameOf(AssignCashDrawers))
        End Set
    End Property
    Public Property DrawerCountIDSelected As Boolean
        Get
            Return _DrawerCountIDSelected
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountIDSelected = value Then Return
            _DrawerCountIDSelected = value
            OnPropertyChanged(NameOf(DrawerCountIDSelected))
        End Set
    End Property
    ''' <summary>
    ''' Integer id compared with =. Changing it from 3 to 3 is ignored, while 3 to 4 raises one
    ''' notification. There is no range check, so zero or negative values are stored as given.
    ''' </summary>
    Public Property EventPricingSelectedID As Integer
        Get
            Return _EventPricingSelectedID
        End Get
        Set(ByVal value As Integer)
            If _EventPricingSelectedID = value Then Return
            _EventPricingSelectedID = value
            OnPropertyChanged(NameOf(EventPricingSelectedID))
        End Set
    End Property

    ''' <summary>
    ''' Collection properties compare with Object.Equals, which for ObservableCollection means
    ''' reference identity. Assigning a new collection with the same items still raises a change.
    ''' Adding or removing items in the current collection never reaches this setter and is reported
    ''' only through the collection's CollectionChanged event.
    ''' </summary>
    Public Property EventPricingAutomatic() As ObservableCollection(Of EventPricing)
        Get
            Return _EventPricingAutomatic
        End Get
        Set(ByVal value As ObservableCollection(Of EventPricing))
            ' Equals here is the shared two-argument Object.Equals, so a current value of Nothing
            ' is handled without an exception: Nothing to Nothing is ignored, and Nothing to a
            ' collection is a change.
            If Equals(_EventPricingAutomatic, value) Then Return
            _EventPricingAutomatic = value
            OnPropertyChanged(NameOf(EventPricingAutomatic))
        End Set
    End Property

    ''' <summary>
    ''' This list is separate from EventPricingAutomatic and the two collections are not linked, so
    ''' an EventPricing added to one does not appear in the other unless the caller adds it there
    ''' too.
    ''' </summary>
    Public Property EventPricingManual() As ObservableCollection(Of EventPricing)
        Get
            Return _EventPricingManual
        End Get
        Set(ByVal value As ObservableCollection(Of EventPricing))
            If Equals(_EventPricingManual, value) Then Return
            _EventPricingManual = value
            OnPropertyChanged(NameOf(EventPricingManual))
        End Set
    End Property
    ''' <summary>
    ''' Holds a single item. Assigning the same instance again is ignored, and editing members of
    ''' the held object raises no change for this property.
    ''' </summary>
    Public Property EmployeeBankDepositToVoid() As EmployeeBankDepositInfo
        Get
            Return _EmployeeBankDepositToVoid
        End Get
        Set(ByVal value As EmployeeBankDepositInfo)
            If Equals(_EmployeeBankDepositToVoid, value) Then Return
            _EmployeeBankDepositToVoid = value
            OnPropertyChanged(NameOf(EmployeeBankDepositToVoid))
        End Set
    End Property

    ''' <summary>
    ''' The list and the SelectedMenuItemCounter properties are stored separately; nothing in these
    ''' setters keeps the selected id in step with the list contents.
    ''' </summary>
    Public Property MenuItemCounters() As ObservableCollection(Of MenuItemCounter)
        Get
            Return _MenuItemCounters
        End Get
        Set(ByVal value As ObservableCollection(Of MenuItemCounter))
            If Equals(_MenuItemCounters, value) Then Return
            _MenuItemCounters = value
            OnPropertyChanged(NameOf(MenuItemCounters))
        End Set
    End Property
    ''' <summary>
    ''' The items keep whatever order the assigned collection already has; the setter does no
    ''' sorting of its own.
    ''' </summary>
    Public Property RegularMenuItemsSorted() As ObservableCollection(Of RegularMenu)
        Get
            Return _RegularMenuItemsSorted
        End Get
        Set(ByVal value As ObservableCollection(Of RegularMenu))
            If Equals(_RegularMenuItemsSorted, value) Then Return
            _RegularMenuItemsSorted = value
            OnPropertyChanged(NameOf(RegularMenuItemsSorted))
        End Set
    End Property

    Public Property EmployeeBankDepositsList() As ObservableCollection(Of EmployeeBankDepositInfo)
        Get
            Return _EmployeeBankDepositsList
        End Get
        Set(ByVal value As ObservableCollection(Of EmployeeBankDepositInfo))
            If Equals(_EmployeeBankDepositsList, value) Then Return
            _EmployeeBankDepositsList = value
            OnPropertyChanged(NameOf(EmployeeBankDepositsList))
        End Set
    End Property
    ''' <summary>
    ''' As with the other list properties, a refresh that builds a new collection raises one
    ''' PropertyChanged, and the bound list switches to the new instance.
    ''' </summary>
    Public Property EmployeeBankEndShiftLogList() As ObservableCollection(Of EndShiftLogInfo)
        Get
            Return _EmployeeBankEndShiftLogList
        End Get
        Set(ByVal value As ObservableCollection(Of EndShiftLogInfo))
            If Equals(_EmployeeBankEndShiftLogList, value) Then Return
            _EmployeeBankEndShiftLogList = value
            OnPropertyChanged(NameOf(EmployeeBankEndShiftLogList))
        End Set
    End Property
    Public Property PaymentMethods() As ObservableCollection(Of TransactionType)
        Get
            Return _PaymentMethods
        End Get
        Set(ByVal value As ObservableCollection(Of TransactionType))
            If Equals(_PaymentMethods, value) Then Return
            _PaymentMethods = value
            OnPropertyChanged(NameOf(PaymentMethods))
        End Set
    End Property
    Public Property EmployeeBankingList() As ObservableCollection(Of EmployeeBankingInfo)
        Get
            Return _EmployeeBankingList
        End Get
        Set(ByVal value As ObservableCollection(Of EmployeeBankingInfo))
            If Equals(_EmployeeBankingList, value) Then Return
            _EmployeeBankingList = value
            OnPropertyChanged(NameOf(EmployeeBankingList))
        End Set
    End Property

    ''' <summary>
    ''' An ObservableCollection of Integer lets Add and Remove on the existing instance update bound
    ''' views without reassigning the property; reassigning swaps the whole list in one
    ''' notification.
    ''' </summary>
    Public Property VoidOrdersToPrint() As ObservableCollection(Of Integer)
        Get
            Return _VoidOrdersToPrint
        End Get
        Set(ByVal value As ObservableCollection(Of Integer))
            If Equals(_VoidOrdersToPrint, value) Then Return
            _VoidOrdersToPrint = value
            OnPropertyChanged(NameOf(VoidOrdersToPrint))
        End Set
    End Property

    Public Property EndOfDaySpecialEvents() As ObservableCollection(Of SpecialEvent)
        Get
            Return _EndOfDaySpecialEvents
        End Get
        Set(ByVal value As ObservableCollection(Of SpecialEvent))
            If Equals(_EndOfDaySpecialEvents, value) Then Return
            _EndOfDaySpecialEvents = value
            OnPropertyChanged(NameOf(EndOfDaySpecialEvents))
        End Set
    End Property
    ''' <summary>
    ''' CashDropToAdd and CashDropToDelete are stored apart from this list. No setter here inserts
    ''' or removes them, so any change to the list has to be made on the collection itself.
    ''' </summary>
    Public Property CashDropsList() As ObservableCollection(Of CashDropInfo)
        Get
            Return _CashDropsList
        End Get
        Set(ByVal value As ObservableCollection(Of CashDropInfo))
            If Equals(_CashDropsList, value) Then Return
            _CashDropsList = value
            OnPropertyChanged(NameOf(CashDropsList))
        End Set
    End Property
    Public Property ManagerReportsList() As ObservableCollection(Of ManagerMiniReportInfo)
        Get
            Return _ManagerReportsList
        End Get
        Set(ByVal value As ObservableCollection(Of ManagerMiniReportInfo))
            If Equals(_ManagerReportsList, value) Then Return
            _ManagerReportsList = value
            OnPropertyChanged(NameOf(ManagerReportsList))
        End Set
    End Property

    ''' <summary>
    ''' When the current value is not Nothing, Object.Equals defers to EmployeeBankingInfo's own
    ''' Equals. If that type overrides Equals, assigning a different but equal object is ignored and
    ''' the field keeps the old instance.
    ''' </summary>
    Public Property EmployeeBankingSelectedUserInfo() As EmployeeBankingInfo
        Get
            Return _EmployeeBankingSelectedUserInfo
        End Get
        Set(ByVal value As EmployeeBankingInfo)
            If Equals(_EmployeeBankingSelectedUserInfo, value) Then Return
            _EmployeeBankingSelectedUserInfo = value
            OnPropertyChanged(NameOf(EmployeeBankingSelectedUserInfo))
        End Set
    End Property

    Public Property CashDropToAdd() As CashDropInfo
        Get
            Return _CashDropToAdd
        End Get
        Set(ByVal value As CashDropInfo)
            If Equals(_CashDropToAdd, value) Then Return
            _CashDropToAdd = value
            OnPropertyChanged(NameOf(CashDropToAdd))
        End Set
    End Property

    Public Property CashDropToDelete() As CashDropInfo
        Get
            Return _CashDropToDelete
        End Get
        Set(ByVal value As CashDropInfo)
            If Equals(_CashDropToDelete, value) Then Return
            _CashDropToDelete = value
            OnPropertyChanged(NameOf(CashDropToDelete))
        End Set
    End Property

    ''' <summary>
    ''' Not checked against ManagerReportsList, so it may hold Nothing or an object that the list
    ''' does not contain.
    ''' </summary>
    Public Property SelectedMiniReport() As ManagerMiniReportInfo
        Get
            Return _SelectedMiniReport
        End Get
        Set(ByVal value As ManagerMiniReportInfo)
            If Equals(_SelectedMiniReport, value) Then Return
            _SelectedMiniReport = value
            OnPropertyChanged(NameOf(SelectedMiniReport))
        End Set
    End Property

    ''' <summary>
    ''' Only replacing the whole object is reported. Changes to members of the current EndOfDayInfo
    ''' produce no notification here, so a view bound through this property sees them only if the
    ''' object raises its own events.
    ''' </summary>
    Public Property EndOfDayInfo() As EndOfDayInfo
        Get
            Return _EndOfDayInfo
        End Get
        Set(value As EndOfDayInfo)
            If Equals(_EndOfDayInfo, value) Then Return
            _EndOfDayInfo = value
            OnPropertyChanged(NameOf(EndOfDayInfo))
        End Set
    End Property

    ''' <summary>
    ''' CashDrawer1Info, CashDrawer2Info and ActiveCashDrawerInfo are three independent holders.
    ''' Assigning either drawer does not change ActiveCashDrawerInfo, so the active one must be
    ''' assigned explicitly.
    ''' </summary>
    Public Property CashDrawer1Info() As CashDrawerResetInfo
        Get
            Return _CashDrawer1Info
        End Get
        Set(value As CashDrawerResetInfo)
            If Equals(_CashDrawer1Info, value) Then Return
            _CashDrawer1Info = value
            OnPropertyChanged(NameOf(CashDrawer1Info))
        End Set
    End Property

    Public Property CashDrawer2Info() As CashDrawerResetInfo
        Get
            Return _CashDrawer2Info
        End Get
        Set(value As CashDrawerResetInfo)
            If Equals(_CashDrawer2Info, value) Then Return
            _CashDrawer2Info = value
            OnPropertyChanged(NameOf(CashDrawer2Info))
        End Set
    End Property

    Public Property ActiveCashDrawerInfo() As CashDrawerResetInfo
        Get
            Return _ActiveCashDrawerInfo
        End Get
        Set(value As CashDrawerResetInfo)
            If Equals(_ActiveCashDrawerInfo, value) Then Return
            _ActiveCashDrawerInfo = value
            OnPropertyChanged(NameOf(ActiveCashDrawerInfo))
        End Set
    End Property

    ''' <summary>
    ''' Command properties are settable and raise a change, so a command assigned after the view has
    ''' bound still reaches the bound control. Assigning the same command object again is ignored.
    ''' </summary>
    Public Property EmployeeBankingEndShiftReprintCommand() As ICommand
        Get
            Return _EmployeeBankingEndShiftReprintCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EmployeeBankingEndShiftReprintCommand, value) Then Return
            _EmployeeBankingEndShiftReprintCommand = value
            OnPropertyChanged(NameOf(EmployeeBankingEndShiftReprintCommand))
        End Set
    End Property

    Public Property EventPriceManualCommand() As ICommand
        Get
            Return _EventPriceManualCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EventPriceManualCommand, value) Then Return
            _EventPriceManualCommand = value
            OnPropertyChanged(NameOf(EventPriceManualCommand))
        End Set
    End Property
    Public Property DrawerStartAmountNumberPadButtonCommand() As ICommand
        Get
            Return _DrawerStartAmountNumberPadButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DrawerStartAmountNumberPadButtonCommand, value) Then Return
            _DrawerStartAmountNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(DrawerStartAmountNumberPadButtonCommand))
        End Set
    End Property

    Public Property EmployeeBankingEndShiftCommand() As ICommand
        Get
            Return _EmployeeBankingEndShiftCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EmployeeBankingEndShiftCommand, value) Then Return
            _EmployeeBankingEndShiftCommand = value
            OnPropertyChanged(NameOf(EmployeeBankingEndShiftCommand))
        End Set
    End Property
    Public Property EmployeeBankingDepositCommand() As ICommand
        Get
            Return _EmployeeBankingDepositCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EmployeeBankingDepositCommand, value) Then Return
            _EmployeeBankingDepositCommand = value
            OnPropertyChanged(NameOf(EmployeeBankingDepositCommand))
        End Set
    End Property

    Public Property EmployeeBankingDepositVoidCommand() As ICommand
        Get
            Return _EmployeeBankingDepositVoidCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EmployeeBankingDepositVoidCommand, value) Then Return
            _EmployeeBankingDepositVoidCommand = value
            OnPropertyChanged(NameOf(EmployeeBankingDepositVoidCommand))
        End Set
    End Property
    Public Property EmployeeBankDepositNumberPadCommand() As ICommand
        Get
            Return _EmployeeBankDepositNumberPadCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_EmployeeBankDepositNumberPadCommand, value) Then Return
            _EmployeeBankDepositNumberPadCommand = value
            OnPropertyChanged(NameOf(EmployeeBankDepositNumberPadCommand))
        End Set
    End Property


    ''' <summary>
    ''' Each command has its own field, so the same ICommand object may be assigned to several
    ''' properties, and each one reports its own change.
    ''' </summary>
    Public Property CashDropDeleteCommand() As ICommand
        Get
            Return _CashDropDeleteCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_CashDropDeleteCommand, value) Then Return
            _CashDropDeleteCommand = value
            OnPropertyChanged(NameOf(CashDropDeleteCommand))
        End Set
    End Property

    Public Property CashDropNumberPadButtonCommand() As ICommand
        Get
            Return _CashDropNumberPadButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_CashDropNumberPadButtonCommand, value) Then Return
            _CashDropNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(CashDropNumberPadButtonCommand))
        End Set
    End Property

    Public Property MainButtonClickedCommand() As ICommand
        Get
            Return _MainButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MainButtonClickedCommand, value) Then Return
            _MainButtonClickedCommand = value
            OnPropertyChanged(NameOf(MainButtonClickedCommand))
        End Set
    End Property
    Public Property DrawerCountNumberPadButtonCommand() As ICommand
        Get
            Return _DrawerCountNumberPadButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DrawerCountNumberPadButtonCommand, value) Then Return
            _DrawerCountNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(DrawerCountNumberPadButtonCommand))
        End Set
    End Property

    Public Property DrawerCountCheckDeleteCommand() As ICommand
        Get
            Return _DrawerCountCheckDeleteCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DrawerCountCheckDeleteCommand, value) Then Return
            _DrawerCountCheckDeleteCommand = value
            OnPropertyChanged(NameOf(DrawerCountCheckDeleteCommand))
        End Set
    End Property
    Public Property DrawerCountGiftCertificateDeleteCommand() As ICommand
        Get
            Return _DrawerCountGiftCertificateDeleteCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DrawerCountGiftCertificateDeleteCommand, value) Then Return
            _DrawerCountGiftCertificateDeleteCommand = value
            OnPropertyChanged(NameOf(DrawerCountGiftCertificateDeleteCommand))
        End Set
    End Property
    Public Property SpecialEventButtonClickedCommand() As ICommand
        Get
            Return _SpecialEventButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_SpecialEventButtonClickedCommand, value) Then Return
            _SpecialEventButtonClickedCommand = value
            OnPropertyChanged(NameOf(SpecialEventButtonClickedCommand))
        End Set
    End Property

    Public Property MiniReportButtonClickedCommand() As ICommand
        Get
            Return _MiniReportButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MiniReportButtonClickedCommand, value) Then Return
            _MiniReportButtonClickedCommand = value
            OnPropertyChanged(NameOf(MiniReportButtonClickedCommand))
        End Set
    End Property
    Public Property MenuItemCountersButtonCommand() As ICommand
        Get
            Return _MenuItemCountersButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MenuItemCountersButtonCommand, value) Then Return
            _MenuItemCountersButtonCommand = value
            OnPropertyChanged(NameOf(MenuItemCountersButtonCommand))
        End Set
    End Property
    ''' <summary>
    ''' MenuItemCounterItemSelectedCommand, MenuItemCounterQtyCommand and
    ''' DeleteMenuItemCounterCommand are assigned independently; any of them may still be Nothing
    ''' while the others are set.
    ''' </summary>
    Public Property MenuItemCounterItemSelectedCommand As ICommand
        Get
            Return _MenuItemCounterItemSelectedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MenuItemCounterItemSelectedCommand, value) Then Return
            _MenuItemCounterItemSelectedCommand = value
            OnPropertyChanged(NameOf(MenuItemCounterItemSelectedCommand))
        End Set
    End Property

    Public Property MenuItemCounterQtyCommand As ICommand
        Get
            Return _MenuItemCounterQtyCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MenuItemCounterQtyCommand, value) Then Return
            _MenuItemCounterQtyCommand = value
            OnPropertyChanged(NameOf(MenuItemCounterQtyCommand))
        End Set
    End Property

    Public Property DeleteMenuItemCounterCommand As ICommand
        Get
            Return _DeleteMenuItemCounterCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DeleteMenuItemCounterCommand, value) Then Return
            _DeleteMenuItemCounterCommand = value
            OnPropertyChanged(NameOf(DeleteMenuItemCounterCommand))
        End Set
    End Property
    Public Property DebugLogCommand As ICommand
        Get
            Return _DebugLogCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DebugLogCommand, value) Then Return
            _DebugLogCommand = value
            OnPropertyChanged(NameOf(DebugLogCommand))
        End Set
    End Property
    ''' <summary>
    ''' Because of the equality guard, selecting the same item id twice raises no second
    ''' notification, so work that must run on every selection cannot rely on this property
    ''' changing.
    ''' </summary>
    Public Property SelectedMenuItemCounterItemId As Integer
        Get
            Return _SelectedMenuItemCounterItemId
        End Get
        Set(ByVal value As Integer)
            If _SelectedMenuItemCounterItemId = value Then Return
            _SelectedMenuItemCounterItemId = value
            OnPropertyChanged(NameOf(SelectedMenuItemCounterItemId))
        End Set
    End Property
    ''' <summary>
    ''' The quantity is kept as text. The setter does no parsing, so input such as "1a" is stored as
    ''' given, and the setter does not touch MenuCounterQuantityErrorVisible.
    ''' </summary>
    Public Property SelectedMenuItemCounterQuantity() As String
        Get
            Return _SelectedMenuItemCounterQuantity
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedMenuItemCounterQuantity, value, StringComparison.Ordinal) Then Return
            _SelectedMenuItemCounterQuantity = value
            OnPropertyChanged(NameOf(SelectedMenuItemCounterQuantity))
        End Set
    End Property
    ''' <summary>
    ''' Set independently of SelectedMenuItemCounterQuantity; clearing the error after a valid entry
    ''' requires assigning False explicitly.
    ''' </summary>
    Public Property MenuCounterQuantityErrorVisible As Boolean
        Get
            Return _MenuCounterQuantityErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _MenuCounterQuantityErrorVisible = value Then Return
            _MenuCounterQuantityErrorVisible = value
            OnPropertyChanged(NameOf(MenuCounterQuantityErrorVisible))
        End Set
    End Property
    ''' <summary>
    ''' PrepPrintersVisible, LicenseVisible and DebugLogVisible are independent visibility flags, so
    ''' showing one does not hide the others.
    ''' </summary>
    Public Property PrepPrintersVisible As Boolean
        Get
            Return _PrepPrintersVisible
        End Get
        Set(ByVal value As Boolean)
            If _PrepPrintersVisible = value Then Return
            _PrepPrintersVisible = value
            OnPropertyChanged(NameOf(PrepPrintersVisible))
        End Set
    End Property

    Public Property LicenseVisible As Boolean
        Get
            Return _LicenseVisible
        End Get
        Set(ByVal value As Boolean)
            If _LicenseVisible = value Then Return
            _LicenseVisible = value
            OnPropertyChanged(NameOf(LicenseVisible))
        End Set
    End Property

    ''' <summary>
    ''' Changing this flag does not update DebugLogEnabledText or DebugLogCommand; each has its own
    ''' field and setter and must be assigned separately.
    ''' </summary>
    Public Property DebugLogVisible As Boolean
        Get
            Return _DebugLogVisible
        End Get
        Set(ByVal value As Boolean)
            If _DebugLogVisible = value Then Return
            _DebugLogVisible = value
            OnPropertyChanged(NameOf(DebugLogVisible))
        End Set
    End Property

#End Region

End Class
