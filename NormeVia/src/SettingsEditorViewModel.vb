' Backs a tablet settings screen. It builds fixed pick lists and a language list, fetches receipt
' printers and card devices from the data service, and mirrors each choice into Xamarin.Essentials
' Preferences keys. The constructor wires two commands and starts InitialSetup, which fills the
' lists before LoadSettings matches stored values against them. Each setting property's setter
' (all but the list and command properties) calls SaveSettings. SaveSettings writes every key,
' pushes button visibility to other view models resolved through Ioc, and then calls LoadSettings
' to re-read and clamp what it wrote. The shared isLoading flag keeps assignments made during
' loading from being saved back.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.EventMessaging
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Main
Imports NormeVia.ViewModels.OrderEntry
Imports NormeVia.Views.Main
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers
Imports Xamarin.Essentials

Public Class SettingsEditorViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' Set while InitialSetup or LoadSettings assigns properties. SaveSettings returns at once
    ''' while it is True, so those assignments are neither written back nor sent round again through
    ''' SaveSettings into LoadSettings.
    ''' </summary>
    Private isLoading As Boolean

    ''' <summary>
    ''' True while ResetPreferences runs, so a load that fails during it does not reset again.
    ''' </summary>
    Private isResetting As Boolean


#Region "Properties"


    Private _HideSettingsCommand As ICommand

    ''' <summary>
    ''' Assigned once in the constructor. It only sends HideTabletSettingsMessage through the
    ''' weak-reference messenger, so the reaction belongs to whatever recipients are registered for
    ''' that message.
    ''' </summary>
    Public Property HideSettingsCommand As ICommand
        Get
            Return _HideSettingsCommand
        End Get
        Set
            If Equals(_HideSettingsCommand, Value) Then Return
            _HideSettingsCommand = Value
            OnPropertyChanged(NameOf(HideSettingsCommand))
        End Set
    End Property

    Private _ResetSettingsCommand As ICommand
    ''' <summary>
    ''' Runs ResetPreferences. That overwrites the stored tablet, printer, card and settle button
    ''' settings with defaults and reloads them. The DefaultLanguageId key is not touched.
    ''' </summary>
    Public Property ResetSettingsCommand As ICommand
        Get
            Return _ResetSettingsCommand
        End Get
        Set
            If Equals(_ResetSettingsCommand, Value) Then Return
            _ResetSettingsCommand = Value
            OnPropertyChanged(NameOf(ResetSettingsCommand))
        End Set
    End Property


    Private _LanguageList As ObservableCollection(Of DescriptionIntegerValuePair)

    ''' <summary>
    ''' Built by SetLanguageList from the data service's languages in use. Each entry's Value is the
    ''' language id that the DefaultLanguageId preference stores.
    ''' </summary>
    Public Property LanguageList As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _LanguageList
        End Get
        Set
            If Equals(_LanguageList, Value) Then Return
            _LanguageList = Value
            OnPropertyChanged(NameOf(LanguageList))
        End Set
    End Property

    Private _TabletIdSource As ObservableCollection(Of Integer)

    ''' <summary>
    ''' Holds 1 to 20, the tablet numbers as shown. The stored TabletId preference is the chosen
    ''' number plus 50.
    ''' </summary>
    Public Property TabletIdSource As ObservableCollection(Of Integer)
        Get
            Return _TabletIdSource
        End Get
        Set
            If Equals(_TabletIdSource, Value) Then Return
            _TabletIdSource = Value
            OnPropertyChanged(NameOf(TabletIdSource))
        End Set
    End Property

    Private _ReceiptPrinterSource As ObservableCollection(Of Integer)

    ''' <summary>
    ''' Filled with 1 and 2 by SetValueLists. The receipt printer choice itself is matched against
    ''' DataServiceReceiptPrinters, not against this list.
    ''' </summary>
    Public Property ReceiptPrinterSource As ObservableCollection(Of Integer)
        Get
            Return _ReceiptPrinterSource
        End Get
        Set
            If Equals(_ReceiptPrinterSource, Value) Then Return
            _ReceiptPrinterSource = Value
            OnPropertyChanged(NameOf(ReceiptPrinterSource))
        End Set
    End Property

    Private _PrepPrinterSource As ObservableCollection(Of Integer)

    ''' <summary>
    ''' Holds 1 to 12, the same range LoadSettings enforces on every SelectedPrepPrinterN value.
    ''' </summary>
    Public Property PrepPrinterSource As ObservableCollection(Of Integer)
        Get
            Return _PrepPrinterSource
        End Get
        Set
            If Equals(_PrepPrinterSource, Value) Then Return
            _PrepPrinterSource = Value
            OnPropertyChanged(NameOf(PrepPrinterSource))
        End Set
    End Property

    Private _DataServiceReceiptPrinters As ObservableCollection(Of DataServiceReceiptPrinter)

    ''' <summary>
    ''' Fetched from the data service with each name prefixed by its printer id. When the fetch
    ''' fails it is left as an empty collection, so LoadSettings can still query it.
    ''' </summary>
    Public Property DataServiceReceiptPrinters As ObservableCollection(Of DataServiceReceiptPrinter)
        Get
            Return _DataServiceReceiptPrinters
        End Get
        Set
            If Equals(_DataServiceReceiptPrinters, Value) Then Return
            _DataServiceReceiptPrinters = Value
            OnPropertyChanged(NameOf(DataServiceReceiptPrinters))
        End Set
    End Property

    Private _CreditCardInterfaceList As ObservableCollection(Of DescriptionIntegerValuePair)

    ''' <summary>
    ''' Two fixed entries: 0 for manual entry and 11 for DC Direct. The value 11 is what turns on
    ''' the settle-credit buttons in other view models.
    ''' </summary>
    Public Property CreditCardInterfaceList As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _CreditCardInterfaceList
        End Get
        Set
            If Equals(_CreditCardInterfaceList, Value) Then Return
            _CreditCardInterfaceList = Value
            OnPropertyChanged(NameOf(CreditCardInterfaceList))
        End Set
    End Property

    Private _DCDirectDevices As ObservableCollection(Of DCDirectDevice)

    ''' <summary>
    ''' Fetched from the data service and empty when that fails. With no devices,
    ''' SelectedDCDirectDevice loads as Nothing and is saved as "0".
    ''' </summary>
    Public Property DCDirectDevices As ObservableCollection(Of DCDirectDevice)
        Get
            Return _DCDirectDevices
        End Get
        Set
            If Equals(_DCDirectDevices, Value) Then Return
            _DCDirectDevices = Value
            OnPropertyChanged(NameOf(DCDirectDevices))
        End Set
    End Property


    Private _CreditCardTransactionTypesList As ObservableCollection(Of DescriptionIntegerValuePair)

    ''' <summary>
    ''' Two fixed entries, 0 and 1, whose Value is stored as the CreditCardTransactionType
    ''' preference.
    ''' </summary>
    Public Property CreditCardTransactionTypesList As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _CreditCardTransactionTypesList
        End Get
        Set
            If Equals(_CreditCardTransactionTypesList, Value) Then Return
            _CreditCardTransactionTypesList = Value
            OnPropertyChanged(NameOf(CreditCardTransactionTypesList))
        End Set
    End Property

    Private _defaultLanguage As DescriptionIntegerValuePair


    ''' <summary>
    ''' Unlike the other keys, DefaultLanguageId is written only when this is not Nothing. Setting
    ''' it to Nothing therefore leaves the stored id in place.
    ''' </summary>
    Public Property DefaultLanguage As DescriptionIntegerValuePair
        Get
            Return _defaultLanguage
        End Get
        Set
            If Equals(_defaultLanguage, Value) Then Return
            _defaultLanguage = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _dcDirectMerchantId As String

    ''' <summary>
    ''' Compared ordinally, so a change in letter case alone counts as a change and triggers a save.
    ''' </summary>
    Public Property DCDirectMerchantId As String
        Get
            Return _dcDirectMerchantId
        End Get
        Set
            If String.Equals(_dcDirectMerchantId, Value, StringComparison.Ordinal) Then Return
            _dcDirectMerchantId = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedCreditCardInterface As DescriptionIntegerValuePair


    ''' <summary>
    ''' LoadSettings assigns this only when the stored value matches a list entry. Otherwise the
    ''' previous selection stays.
    ''' </summary>
    Public Property SelectedCreditCardInterface As DescriptionIntegerValuePair
        Get
            Return _selectedCreditCardInterface
        End Get
        Set
            If Equals(_selectedCreditCardInterface, Value) Then Return
            _selectedCreditCardInterface = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedDCDirectDevice As DCDirectDevice


    Public Property SelectedDCDirectDevice As DCDirectDevice
        Get
            Return _selectedDCDirectDevice
        End Get
        Set
            If Equals(_selectedDCDirectDevice, Value) Then Return
            _selectedDCDirectDevice = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedCreditCardTransactionType As DescriptionIntegerValuePair


    Public Property SelectedCreditCardTransactionType As DescriptionIntegerValuePair
        Get
            Return _selectedCreditCardTransactionType
        End Get
        Set
            If Equals(_selectedCreditCardTransactionType, Value) Then Return
            _selectedCreditCardTransactionType = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedTabletId As Integer

    ''' <summary>
    ''' Holds the displayed tablet number. SaveSettings stores it plus 50 and LoadSettings subtracts
    ''' 50, so a stored "53" shows as 3.
    ''' </summary>
    Public Property SelectedTabletId As Integer
        Get
            Return _selectedTabletId
        End Get
        Set
            If _selectedTabletId = Value Then Return
            _selectedTabletId = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _settleButtonVisible As Boolean

    Private _selectedDataServiceReceiptPrinter As DataServiceReceiptPrinter

    ''' <summary>
    ''' Nothing when the stored printer id matches no fetched printer. In that case SaveSettings
    ''' writes "1".
    ''' </summary>
    Public Property SelectedDataServiceReceiptPrinter As DataServiceReceiptPrinter
        Get
            Return _selectedDataServiceReceiptPrinter
        End Get
        Set
            If Equals(_selectedDataServiceReceiptPrinter, Value) Then Return
            _selectedDataServiceReceiptPrinter = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    ''' <summary>
    ''' Its value is kept by the data service rather than in Preferences. The message is sent after
    ''' SaveSettings and outside the isLoading check, so it also goes out when LoadSettings assigns
    ''' a different value.
    ''' </summary>
    Public Property SettleButtonVisible As Boolean
        Get
            Return _settleButtonVisible
        End Get
        Set
            If _settleButtonVisible = Value Then Return
            _settleButtonVisible = Value
            OnPropertyChanged()
            SaveSettings()
            WeakReferenceMessenger.Default.Send(New UpdateTabletSettleButtonVisibilityMessage With {.IsVisible = SettleButtonVisible})
        End Set
    End Property

    Private _prepPrinterAllowOverride As Boolean

    ''' <summary>
    ''' Stored as "1" or "0". LoadSettings turns the override on only for the exact text "1".
    ''' </summary>
    Public Property PrepPrinterAllowOverride As Boolean
        Get
            Return _prepPrinterAllowOverride
        End Get
        Set
            If _prepPrinterAllowOverride = Value Then Return
            _prepPrinterAllowOverride = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter1 As Integer

    ''' <summary>
    ''' Each of the twelve SelectedPrepPrinterN properties maps to the PREPPRINTERN preference and
    ''' holds a printer number from 1 to 12. By default, slot N points at printer N.
    ''' </summary>
    Public Property SelectedPrepPrinter1 As Integer
        Get
            Return _selectedPrepPrinter1
        End Get
        Set
            If _selectedPrepPrinter1 = Value Then Return
            _selectedPrepPrinter1 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter2 As Integer

    Public Property SelectedPrepPrinter2 As Integer
        Get
            Return _selectedPrepPrinter2
        End Get
        Set
            If _selectedPrepPrinter2 = Value Then Return
            _selectedPrepPrinter2 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter3 As Integer

    Public Property SelectedPrepPrinter3 As Integer
        Get
            Return _selectedPrepPrinter3
        End Get
        Set
            If _selectedPrepPrinter3 = Value Then Return
            _selectedPrepPrinter3 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter4 As Integer

    Public Property SelectedPrepPrinter4 As Integer
        Get
            Return _selectedPrepPrinter4
        End Get
        Set
            If _selectedPrepPrinter4 = Value Then Return
            _selectedPrepPrinter4 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter5 As Integer

    Public Property SelectedPrepPrinter5 As Integer
        Get
            Return _selectedPrepPrinter5
        End Get
        Set
            If _selectedPrepPrinter5 = Value Then Return
            _selectedPrepPrinter5 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter6 As Integer

    Public Property SelectedPrepPrinter6 As Integer
        Get
            Return _selectedPrepPrinter6
        End Get
        Set
            If _selectedPrepPrinter6 = Value Then Return
            _selectedPrepPrinter6 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter7 As Integer

    Public Property SelectedPrepPrinter7 As Integer
        Get
            Return _selectedPrepPrinter7
        End Get
        Set
            If _selectedPrepPrinter7 = Value Then Return
            _selectedPrepPrinter7 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter8 As Integer

    Public Property SelectedPrepPrinter8 As Integer
        Get
            Return _selectedPrepPrinter8
        End Get
        Set
            If _selectedPrepPrinter8 = Value Then Return
            _selectedPrepPrinter8 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter9 As Integer

    Public Property SelectedPrepPrinter9 As Integer
        Get
            Return _selectedPrepPrinter9
        End Get
        Set
            If _selectedPrepPrinter9 = Value Then Return
            _selectedPrepPrinter9 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter10 As Integer

    Public Property SelectedPrepPrinter10 As Integer
        Get
            Return _selectedPrepPrinter10
        End Get
        Set
            If _selectedPrepPrinter10 = Value Then Return
            _selectedPrepPrinter10 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter11 As Integer

    Public Property SelectedPrepPrinter11 As Integer
        Get
            Return _selectedPrepPrinter11
        End Get
        Set
            If _selectedPrepPrinter11 = Value Then Return
            _selectedPrepPrinter11 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property

    Private _selectedPrepPrinter12 As Integer

    Public Property SelectedPrepPrinter12 As Integer
        Get
            Return _selectedPrepPrinter12
        End Get
        Set
            If _selectedPrepPrinter12 = Value Then Return
            _selectedPrepPrinter12 = Value
            OnPropertyChanged()
            SaveSettings()
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The commands are created before InitialSetup, so they exist even if setup fails.
    ''' InitialSetup's task is not awaited: the constructor returns once the first awaited fetch
    ''' does not finish at once, and the rest of the loading completes later.
    ''' </summary>
    Public Sub New()
        Try

            HideSettingsCommand = New RelayCommand(Of Object)(Sub()
                                                                  WeakReferenceMessenger.Default.Send(New HideTabletSettingsMessage())
                                                              End Sub)
            ResetSettingsCommand = New RelayCommand(Of Object)(Sub() ResetPreferences())

            InitialSetup()

        Catch ex As Exception
            ' InitialSetup catches and logs its own failures, so this handler mainly covers
            ' command creation.
            ErrorLog.WriteErrorLog(ex, ".ctor")
        End Try
    End Sub

    ''' <summary>
    ''' InitialSetup runs this before LoadSettings, because LoadSettings queries
    ''' CreditCardInterfaceList and CreditCardTransactionTypesList and those queries would fail on
    ''' Nothing.
    ''' </summary>
    Private Sub SetValueLists()
        Try

            Dim tabletids As New List(Of Integer)
            For lnCount = 1 To 20
                tabletids.Add(lnCount)
            Next
            TabletIdSource = New ObservableCollection(Of Integer)(tabletids)
            tabletids = Nothing

            Dim receiptPrinters As New List(Of Integer) From {1, 2}
            ReceiptPrinterSource = New ObservableCollection(Of Integer)(receiptPrinters)
            receiptPrinters = Nothing

            Dim prepPrinters As New List(Of Integer)
            For lnCount = 1 To 12
                prepPrinters.Add(lnCount)
            Next
            PrepPrinterSource = New ObservableCollection(Of Integer)(prepPrinters)
            prepPrinters = Nothing

            ' These interface values are what the CreditCardInterface preference holds.
            ' SaveSettings and LoadSettings compare against "11", the DC Direct entry.
            CreditCardInterfaceList = New ObservableCollection(Of DescriptionIntegerValuePair) From {
            New DescriptionIntegerValuePair With {.Description = "Enter Manually", .Value = 0},
            New DescriptionIntegerValuePair With {.Description = "DC Direct", .Value = 11}
            }

            CreditCardTransactionTypesList = New ObservableCollection(Of DescriptionIntegerValuePair) From {
            New DescriptionIntegerValuePair With {.Description = "Preauth/Capture", .Value = 0},
            New DescriptionIntegerValuePair With {.Description = "Sale/Adjust", .Value = 1}
            }
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SetValueLists))
        End Try
    End Sub
    ''' <summary>
    ''' Builds one entry per language id in use, named from the full language list. It then selects
    ''' the entry whose id matches the stored DefaultLanguageId.
    ''' </summary>
    Private Sub SetLanguageList()

        Try


            Dim languagesinuse = Dataservice.LanguagesInUse
            Dim lang = Dataservice.LanguageList
            Dim languages As New List(Of DescriptionIntegerValuePair)
            For Each languageid In languagesinuse
                ' If no language in the full list has this id, FirstOrDefault yields Nothing and
                ' the entry gets no description.
                Dim language = lang.Where(Function(x) x.LanguageId = languageid).Select(Function(x) x.LanguageName).FirstOrDefault
                languages.Add(New DescriptionIntegerValuePair() With {.Description = language, .Value = languageid.Value})
            Next
            LanguageList = New ObservableCollection(Of DescriptionIntegerValuePair)(languages)
            languages = Nothing
            ' "0" is used when nothing is stored. Non-numeric stored text makes CType throw, and
            ' the handler below leaves DefaultLanguage unchanged.
            Dim defaultLanguageId = CType(Preferences.Get("DefaultLanguageId", "0"), Integer)
            ' If no entry has the stored id, DefaultLanguage becomes Nothing. During InitialSetup
            ' isLoading is set, so this assignment is not saved.
            DefaultLanguage = LanguageList.Where(Function(x) x.Value = defaultLanguageId).FirstOrDefault
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SetLanguageList))
        End Try
    End Sub

    ''' <summary>
    ''' Writes defaults straight to storage instead of through the properties, so SaveSettings does
    ''' not run once per value. LoadSettings then pulls the defaults into the properties in one
    ''' pass; the TabletId default "51" loads as tablet 1.
    ''' </summary>
    Private Sub ResetPreferences()
        Try
            isResetting = True
            Preferences.Set("TabletId", "51")
            Preferences.Set("TabletReceiptPrinterId", "1")
            Preferences.Set("PrepPrintersAllowOverride", "0")
            ' Slot N defaults to printer N, the same fallback LoadSettings uses for out-of-range
            ' values.
            For lnCount = 1 To 12
                Preferences.Set("PREPPRINTER" & CStr(lnCount), CStr(lnCount))
            Next
            Preferences.Set("DCDirectMerchantId", "")
            Preferences.Set("CreditCardInterface", "0")
            Preferences.Set("DCDirectDevice", "0")
            Preferences.Set("CreditCardTransactionType", "0")
            Dataservice.HttpClient.SaveBoolean("OrderEntryScreenTabletSettleButton", False)
            ' The message carries SettleButtonVisible as it stands before LoadSettings reads the
            ' stored False back from the data service.
            WeakReferenceMessenger.Default.Send(New UpdateTabletSettleButtonVisibilityMessage With {.IsVisible = SettleButtonVisible})

            LoadSettings()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ResetPreferences))
        Finally
            isResetting = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes every setting at once, whichever property changed, so storage holds the whole current
    ''' state. It then calls LoadSettings, which re-reads and clamps the values; because
    ''' LoadSettings runs under isLoading, its assignments do not call back into this method.
    ''' </summary>
    Private Sub SaveSettings()
        Try

            ' Assignments made by LoadSettings, InitialSetup or SetLanguageList during loading
            ' stop here and are not written back.
            If isLoading Then Return
            ' Tablet 3 is stored as "53". LoadSettings accepts stored values from 50 to 71.
            Preferences.Set("TabletId", CStr(SelectedTabletId + 50))

            If SelectedDataServiceReceiptPrinter IsNot Nothing Then
                Preferences.Set("TabletReceiptPrinterId", CStr(SelectedDataServiceReceiptPrinter.PrinterId))
            Else
                Preferences.Set("TabletReceiptPrinterId", "1")
            End If
            Preferences.Set("PrepPrintersAllowOverride", If(PrepPrinterAllowOverride, "1", "0"))
            Preferences.Set("PREPPRINTER1", CStr(SelectedPrepPrinter1))
            Preferences.Set("PREPPRINTER2", CStr(SelectedPrepPrinter2))
            Preferences.Set("PREPPRINTER3", CStr(SelectedPrepPrinter3))
            Preferences.Set("PREPPRINTER4", CStr(SelectedPrepPrinter4))
            Preferences.Set("PREPPRINTER5", CStr(SelectedPrepPrinter5))
            Preferences.Set("PREPPRINTER6", CStr(SelectedPrepPrinter6))
            Preferences.Set("PREPPRINTER7", CStr(SelectedPrepPrinter7))
            Preferences.Set("PREPPRINTER8", CStr(SelectedPrepPrinter8))
            Preferences.Set("PREPPRINTER9", CStr(SelectedPrepPrinter9))
            Preferences.Set("PREPPRINTER10", CStr(SelectedPrepPrinter10))
            Preferences.Set("PREPPRINTER11", CStr(SelectedPrepPrinter11))
            Preferences.Set("PREPPRINTER12", CStr(SelectedPrepPrinter12))
            ' SelectedCreditCardInterface and SelectedCreditCardTransactionType
            ' are read without a null check. If one is Nothing, the exception ends the save there
            ' and every later value is not written.
            If DefaultLanguage IsNot Nothing Then Preferences.Set("DefaultLanguageId", CStr(DefaultLanguage.Value))

            ' The settle button setting goes to the data service and straight to the order entry
            ' view model. If that view model is not registered with Ioc, GetRequiredService throws
            ' and the save ends here.
            Dataservice.HttpClient.SaveBoolean("OrderEntryScreenTabletSettleButton", SettleButtonVisible)
            Ioc.Default.GetRequiredService(Of OrderEntryViewModel)().TabletSettleButtonVisible = SettleButtonVisible


            Preferences.Set("CreditCardInterface", SelectedCreditCardInterface.Value.ToString)
            ' The settle-credit buttons show only when the chosen interface value is 11, the DC
            ' Direct entry.
            Ioc.Default.GetRequiredService(Of OrderEntryViewModel)().XamarinSettleCreditButtonVisible = SelectedCreditCardInterface.Value.ToString = "11"
            Ioc.Default.GetRequiredService(Of OrdersListViewModel)().XamarinSettleCreditButtonVisible = SelectedCreditCardInterface.Value.ToString = "11"
            Preferences.Set("DCDirectMerchantId", DCDirectMerchantId)
            ' When no device is selected, "0" is stored.
            Preferences.Set("DCDirectDevice", If(SelectedDCDirectDevice IsNot Nothing, SelectedDCDirectDevice.Id.ToString(), "0"))
            Preferences.Set("CreditCardTransactionType", SelectedCreditCardTransactionType.Value.ToString)


            ' Reloading after the save normalises what was just written and refreshes the other
            ' view models' settle-credit flags from storage.
            LoadSettings()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SaveSettings))
        End Try
    End Sub


    ''' <summary>
    ''' The order matters: fixed lists first, then the two remote fetches, then LoadSettings, which
    ''' matches stored ids against those lists. isLoading covers the whole sequence so that
    ''' SetLanguageList's assignment is not saved. The result is True on success and False after a
    ''' logged failure.
    ''' </summary>
    Private Async Function InitialSetup() As Task(Of Boolean)
        Try

            isLoading = True

            SetValueLists()
            SetLanguageList()
            Await GetDataServiceReceiptPrinters()

            Await GetDCDirectDevices()

            LoadSettings()

            isLoading = False
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(InitialSetup))
            isLoading = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Printer 3 named "Bar" becomes "3 - Bar" for display. PrinterId itself is unchanged, and it
    ''' is what LoadSettings matches on.
    ''' </summary>
    Private Async Function GetDataServiceReceiptPrinters() As Task
        Try
            Dim serviceList = Await Dataservice.HttpClient.GetDataServiceReceiptPrinters()
            For Each printer In serviceList
                printer.PrinterName = printer.PrinterId & " - " & printer.PrinterName
            Next
            DataServiceReceiptPrinters = New ObservableCollection(Of DataServiceReceiptPrinter)(serviceList)
        Catch ex As Exception
            ' A failed fetch, including a Nothing result reaching the loop, leaves an empty
            ' collection. LoadSettings then finds no printer instead of failing on Nothing.
            ErrorLog.WriteErrorLog(ex, NameOf(GetDataServiceReceiptPrinters))
            DataServiceReceiptPrinters = New ObservableCollection(Of DataServiceReceiptPrinter)
        End Try
    End Function

    Private Async Function GetDCDirectDevices() As Task
        Try

            ' On failure the empty collection set below lets LoadSettings query the list and
            ' simply find no device.
            Dim returnList = Await Dataservice.HttpClient.DCDirectDevices()
            DCDirectDevices = New ObservableCollection(Of DCDirectDevice)(returnList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetDCDirectDevices))
            DCDirectDevices = New ObservableCollection(Of DCDirectDevice)
        End Try
    End Function

    ''' <summary>
    ''' Reads every stored setting into the properties, checks each against its valid range and
    ''' writes a default back to storage for any value it rejects. It sets isLoading itself, so it
    ''' can be called from SaveSettings, InitialSetup or ResetPreferences without its assignments
    ''' being saved.
    ''' </summary>
    Private Sub LoadSettings()
        Try


            isLoading = True

            ' The card settings have their own handler. A failure there is only logged, and the
            ' tablet, printer and prep printer values still load.
            Try
                Dim ccinterface As String
                Dim dcDirectDeviceId As String
                Dim creditCardTransactionType As String
                DCDirectMerchantId = Preferences.Get("DCDirectMerchantId", "")
                ccinterface = Preferences.Get("CreditCardInterface", "0")
                ' The stored text is compared with the integer Value, so "11" selects the DC
                ' Direct entry. An unknown value keeps the current selection.
                Dim tempValue = CreditCardInterfaceList.Where(Function(x) x.Value = ccinterface).FirstOrDefault
                If tempValue IsNot Nothing Then SelectedCreditCardInterface = tempValue
                ' These flags come from the stored text itself, so they follow storage even when
                ' no list entry matched.
                Ioc.Default.GetRequiredService(Of OrdersListViewModel)().XamarinSettleCreditButtonVisible = ccinterface = "11"
                Ioc.Default.GetRequiredService(Of MainWindowViewModel)().XamarinSettleCreditButtonVisible = ccinterface = "11"
                dcDirectDeviceId = Preferences.Get("DCDirectDevice", "0")
                ' Unlike the interface, a stored id that matches no fetched device sets the
                ' selection to Nothing.
                SelectedDCDirectDevice = DCDirectDevices.Where(Function(x) x.Id = dcDirectDeviceId).FirstOrDefault
                creditCardTransactionType = Preferences.Get("CreditCardTransactionType", "0")
                ' An unmatched stored type likewise leaves the selection Nothing.
                SelectedCreditCardTransactionType = CreditCardTransactionTypesList.Where(Function(x) x.Value = creditCardTransactionType).FirstOrDefault
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(LoadSettings))
            End Try

            Dim tabletId = Preferences.Get("TabletId", "51")
            ' Stored values 50 to 71 are kept and shown as 0 to 21. Anything else, such as "abc"
            ' or "80", is replaced in storage by "51" and shown as tablet 1. OrElse skips the
            ' conversions when the text is not numeric.
            If Not IsNumeric(tabletId) OrElse (CType(tabletId, Integer) < 50 Or CType(tabletId, Integer) > 71) Then
                tabletId = "51"
                Preferences.Set("TabletId", tabletId)
            End If
            SelectedTabletId = CInt(tabletId) - 50


            Dim tabletReceiptPrinterId = Preferences.Get("TabletReceiptPrinterId", "1")
            ' Receipt printer ids 1 to 10 are accepted. Anything else is reset to "1" in storage
            ' before it is matched against the fetched printers.
            If Not IsNumeric(tabletReceiptPrinterId) OrElse (CType(tabletReceiptPrinterId, Integer) < 1 Or CType(tabletReceiptPrinterId, Integer) > 10) Then
                tabletReceiptPrinterId = "1"
                Preferences.Set("TabletReceiptPrinterId", tabletReceiptPrinterId)
            End If
            SelectedDataServiceReceiptPrinter = DataServiceReceiptPrinters.Where(Function(x) x.PrinterId = CInt(tabletReceiptPrinterId)).FirstOrDefault
            ' Reads the settle button flag from the data service, defaulting to False. Reading
            ' Result blocks this method until the pool-thread task finishes.
            SettleButtonVisible = Task.Run(Async Function()
                                               Return Await Dataservice.HttpClient.BooleanSetting("OrderEntryScreenTabletSettleButton", False)
                                           End Function).Result


            Dim allowOverride = Preferences.Get("PrepPrintersAllowOverride", "0")
            ' Numeric text outside 0 to 1, or text that is not numeric, is rewritten as "0".
            ' Numeric text such as "01" passes the check but is not "1", so it leaves the override
            ' off.
            If Not IsNumeric(allowOverride) OrElse (CType(allowOverride, Integer) < 0 Or CType(allowOverride, Integer) > 1) Then
                allowOverride = "0"
                Preferences.Set("PrepPrintersAllowOverride", allowOverride)
            End If
            PrepPrinterAllowOverride = allowOverride = "1"


            ' Each slot reads PREPPRINTERN with N as its default. A number outside 1 to 12 resets
            ' both the slot and its stored value to N, so a stored "15" in slot 3 becomes 3.
            ' Non-numeric text makes CInt throw, which jumps to the outer handler and skips the
            ' remaining slots.
            SelectedPrepPrinter1 = CInt(Preferences.Get("PREPPRINTER1", "1"))
            If SelectedPrepPrinter1 < 1 Or SelectedPrepPrinter1 > 12 Then
                SelectedPrepPrinter1 = 1
                Preferences.Set("PREPPRINTER1", "1")
            End If
            SelectedPrepPrinter2 = CInt(Preferences.Get("PREPPRINTER2", "2"))
            If SelectedPrepPrinter2 < 1 Or SelectedPrepPrinter2 > 12 Then
                SelectedPrepPrinter2 = 2
                Preferences.Set("PREPPRINTER2", "2")
            End If
            SelectedPrepPrinter3 = CInt(Preferences.Get("PREPPRINTER3", "3"))
            If SelectedPrepPrinter3 < 1 Or SelectedPrepPrinter3 > 12 Then
                SelectedPrepPrinter3 = 3
                Preferences.Set("PREPPRINTER3", "3")
            End If
            SelectedPrepPrinter4 = CInt(Preferences.Get("PREPPRINTER4", "4"))
            If SelectedPrepPrinter4 < 1 Or SelectedPrepPrinter4 > 12 Then
                SelectedPrepPrinter4 = 4
                Preferences.Set("PREPPRINTER4", "4")
            End If
            SelectedPrepPrinter5 = CInt(Preferences.Get("PREPPRINTER5", "5"))
            If SelectedPrepPrinter5 < 1 Or SelectedPrepPrinter5 > 12 Then
                SelectedPrepPrinter5 = 5
                Preferences.Set("PREPPRINTER5", "5")
            End If
            SelectedPrepPrinter6 = CInt(Preferences.Get("PREPPRINTER6", "6"))
            If SelectedPrepPrinter6 < 1 Or SelectedPrepPrinter6 > 12 Then
                SelectedPrepPrinter6 = 6
                Preferences.Set("PREPPRINTER6", "6")
            End If
            SelectedPrepPrinter7 = CInt(Preferences.Get("PREPPRINTER7", "7"))
            If SelectedPrepPrinter7 < 1 Or SelectedPrepPrinter7 > 12 Then
                SelectedPrepPrinter7 = 7
                Preferences.Set("PREPPRINTER7", "7")
            End If
            SelectedPrepPrinter8 = CInt(Preferences.Get("PREPPRINTER8", "8"))
            If SelectedPrepPrinter8 < 1 Or SelectedPrepPrinter8 > 12 Then
                SelectedPrepPrinter8 = 8
                Preferences.Set("PREPPRINTER8", "8")
            End If
            SelectedPrepPrinter9 = CInt(Preferences.Get("PREPPRINTER9", "9"))
            If SelectedPrepPrinter9 < 1 Or SelectedPrepPrinter9 > 12 Then
                SelectedPrepPrinter9 = 9
                Preferences.Set("PREPPRINTER9", "9")
            End If
            SelectedPrepPrinter10 = CInt(Preferences.Get("PREPPRINTER10", "10"))
            If SelectedPrepPrinter10 < 1 Or SelectedPrepPrinter10 > 12 Then
                SelectedPrepPrinter10 = 10
                Preferences.Set("PREPPRINTER10", "10")
            End If
            SelectedPrepPrinter11 = CInt(Preferences.Get("PREPPRINTER11", "11"))
            If SelectedPrepPrinter11 < 1 Or SelectedPrepPrinter11 > 12 Then
                SelectedPrepPrinter11 = 11
                Preferences.Set("PREPPRINTER11", "11")
            End If
            SelectedPrepPrinter12 = CInt(Preferences.Get("PREPPRINTER12", "12"))
            If SelectedPrepPrinter12 < 1 Or SelectedPrepPrinter12 > 12 Then
                SelectedPrepPrinter12 = 12
                Preferences.Set("PREPPRINTER12", "12")
            End If

            ' Cleared here on success and in the handler on failure, so later setter calls save
            ' again.
            isLoading = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(LoadSettings))
            isLoading = False
            ' A failed load writes the defaults and loads once more, so a bad stored value such as
            ' non-numeric prep printer text is replaced in storage. This also happens when the
            ' failing load is the one run at the end of SaveSettings.
            If Not isResetting Then ResetPreferences()
        End Try
    End Sub


End Class
