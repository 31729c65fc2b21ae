' Holds the inventory count page's bindable state: the constructor wires the commands, and
' properties hold lookup lists, the full and filtered item lists and the current selections. Each
' setter returns early when the value is unchanged and otherwise raises OnPropertyChanged. The
' category, aisle, count-time and search-text setters also call FilterList. A change to any of
' them therefore rebuilds InventoryQuantityOnHandListFiltered and TotalValueText at once.
' InitialSetup fills the lookup lists and LoadItems the full item list.
Imports System
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.BarcodeScannerPage
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.Inventory

  Public Class InventoryCountPageViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Assigning _ReorderQueryTypeId directly raises no change notification. Errors are logged
    ''' rather than thrown, so a failure leaves whatever was assigned before it.
    ''' </summary>
    Public Sub New()
      Try

        MainButtonCommand = New RelayCommand(Of String)(Sub(x) MainButtonClicked(x))
        ' CType turns a Nothing parameter into 0. A value that cannot be converted throws inside
        ' the command lambda, outside ItemSelected's Try.
        ItemSelectedCommand = New RelayCommand(Of Object)(Sub(x) ItemSelected(CType(x, Integer)))
        _ReorderQueryTypeId = 0 ' default

        ' Local time, captured once at construction.
        QueryDate = Now
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Sub

    ''' <summary>
    ''' FilterList reads InventoryCategoryId from this with no null check. It must therefore hold an
    ''' entry, such as the id 0 "All Categories" one, whenever filtering runs over loaded data.
    ''' </summary>
    Private _selectedInventoryCategory As InventoryCategory

    Public Property SelectedInventoryCategory() As InventoryCategory
      Get
        Return _selectedInventoryCategory
      End Get
      Set(value As InventoryCategory)
        If Equals(_selectedInventoryCategory, value) Then Return
        _selectedInventoryCategory = value
        OnPropertyChanged(NameOf(SelectedInventoryCategory))
        ' Runs after the field is stored, so the filter sees the new selection; setting Nothing
        ' makes FilterList throw, which it logs.
        FilterList()
      End Set
    End Property

    ''' <summary>
    ''' Aisle id 0 ("All Locations") means no aisle filter; like the category, it must not be
    ''' Nothing once the full list is loaded.
    ''' </summary>
    Private _selectedInventoryAisle As InventoryAisle

    Public Property SelectedInventoryAisle() As InventoryAisle
      Get
        Return _selectedInventoryAisle
      End Get
      Set(value As InventoryAisle)

        If Equals(_selectedInventoryAisle, value) Then Return
        _selectedInventoryAisle = value
        OnPropertyChanged(NameOf(SelectedInventoryAisle))
        FilterList()
      End Set
    End Property

    ''' <summary>
    ''' -1 means any count time; 0, 1 and 2 must equal an item's CountTime. The field starts at 0,
    ''' so InitialSetup's -1 counts as a change and refilters.
    ''' </summary>
    Private _selectedCountTime As Integer

    Public Property SelectedCountTime() As Integer
      Get
        Return _selectedCountTime
      End Get
      Set(value As Integer)
        If _selectedCountTime = value Then Return
        _selectedCountTime = value
        OnPropertyChanged(NameOf(SelectedCountTime))
        FilterList()
      End Set
    End Property

    ''' <summary>
    ''' Compared ordinally, so a change of letter case alone still reruns FilterList even though the
    ''' search ignores case.
    ''' </summary>
    Private _filter As String
    Public Property Filter() As String
      Get
        Return _filter
      End Get
      Set(value As String)
        If String.Equals(_filter, value, StringComparison.Ordinal) Then
          Return
        End If
        _filter = value
        OnPropertyChanged(NameOf(Filter))
        FilterList()
      End Set
    End Property

    Private _MainButtonCommand As ICommand
    Public Overloads Property MainButtonCommand As ICommand
      Get
        Return _MainButtonCommand
      End Get
      Set(ByVal value As ICommand)
        If Equals(_MainButtonCommand, value) Then Return
        _MainButtonCommand = value
        OnPropertyChanged(nameof(MainButtonCommand))
      End Set
    End Property

    ''' <summary>
    ''' The unfiltered source read by FilterList, GetCategoriesInUse and ItemSelected; LoadItems
    ''' replaces it with a new instance.
    ''' </summary>
    Private _InventoryQuantityOnHandListAll As ObservableCollection(Of InventoryQuantityOnHand)
    Public Overloads Property InventoryQuantityOnHandListAll As ObservableCollection(Of InventoryQuantityOnHand)
      Get
        Return _InventoryQuantityOnHandListAll
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryQuantityOnHand))
        If Equals(_InventoryQuantityOnHandListAll, value) Then Return
        _InventoryQuantityOnHandListAll = value

        OnPropertyChanged(nameof(InventoryQuantityOnHandListAll))
      End Set
    End Property
    ''' <summary>
    ''' Replaced as a whole by each FilterList run rather than edited in place.
    ''' </summary>
    Private _InventoryQuantityOnHandListFiltered As ObservableCollection(Of InventoryQuantityOnHand)
    Public Overloads Property InventoryQuantityOnHandListFiltered As ObservableCollection(Of InventoryQuantityOnHand)
      Get
        Return _InventoryQuantityOnHandListFiltered
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryQuantityOnHand))
        If Equals(_InventoryQuantityOnHandListFiltered, value) Then Return
        _InventoryQuantityOnHandListFiltered = value

        OnPropertyChanged(nameof(InventoryQuantityOnHandListFiltered))
      End Set
    End Property

    Private _InventoryItemsList As ObservableCollection(Of LormeTia.Inventory)
    Public Overloads Property InventoryItemsList As ObservableCollection(Of LormeTia.Inventory)
      Get
        Return _InventoryItemsList
      End Get
      Set(ByVal value As ObservableCollection(Of LormeTia.Inventory))
        If Equals(_InventoryItemsList, value) Then Return
        _InventoryItemsList = value

        OnPropertyChanged(nameof(InventoryItemsList))
      End Set
    End Property
    ''' <summary>
    ''' Starts with an id 0 "All Categories" entry; GetCategoriesInUse takes names from it, and
    ''' InitialSetup selects its first entry.
    ''' </summary>
    Private _InventoryCategoriesList As ObservableCollection(Of InventoryCategory)
    Public Overloads Property InventoryCategoriesList As ObservableCollection(Of InventoryCategory)
      Get
        Return _InventoryCategoriesList
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryCategory))
        If Equals(_InventoryCategoriesList, value) Then Return
        _InventoryCategoriesList = value

        OnPropertyChanged(nameof(InventoryCategoriesList))
      End Set
    End Property

    ''' <summary>
    ''' Only the categories that occur in the full list, as built by GetCategoriesInUse.
    ''' </summary>
    Private _InventoryCategoriesInUseList As ObservableCollection(Of InventoryCategory)
    Public Overloads Property InventoryCategoriesInUseList As ObservableCollection(Of InventoryCategory)
      Get
        Return _InventoryCategoriesInUseList
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryCategory))
        If Equals(_InventoryCategoriesInUseList, value) Then Return
        _InventoryCategoriesInUseList = value

        OnPropertyChanged(nameof(InventoryCategoriesInUseList))
      End Set
    End Property

    Private _InventorySuppliersList As ObservableCollection(Of Supplier)
    Public Overloads Property InventorySuppliersList As ObservableCollection(Of Supplier)
      Get
        Return _InventorySuppliersList
      End Get
      Set(ByVal value As ObservableCollection(Of Supplier))
        If Equals(_InventorySuppliersList, value) Then Return
        _InventorySuppliersList = value

        OnPropertyChanged(nameof(InventorySuppliersList))
      End Set
    End Property

    Private _InventoryAislesList As ObservableCollection(Of InventoryAisle)
    Public Overloads Property InventoryAislesList As ObservableCollection(Of InventoryAisle)
      Get
        Return _InventoryAislesList
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryAisle))
        If Equals(_InventoryAislesList, value) Then Return
        _InventoryAislesList = value

        OnPropertyChanged(nameof(InventoryAislesList))
      End Set
    End Property

    ''' <summary>
    ''' Searched by unit id in LoadItems for each item's unit, pack and case names.
    ''' </summary>
    Private _InventoryUnitsList As ObservableCollection(Of InventoryUnit)
    Public Overloads Property InventoryUnitsList As ObservableCollection(Of InventoryUnit)
      Get
        Return _InventoryUnitsList
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryUnit))
        If Equals(_InventoryUnitsList, value) Then Return
        _InventoryUnitsList = value

        OnPropertyChanged(nameof(InventoryUnitsList))
      End Set
    End Property

    ''' <summary>
    ''' Entries -1 to 2 built in InitialSetup; an entry's Value is what SelectedCountTime holds.
    ''' </summary>
    Private _CountTimeList As ObservableCollection(Of DescriptionIntegerValuePair)
    Public Overloads Property CountTimeList As ObservableCollection(Of DescriptionIntegerValuePair)
      Get
        Return _CountTimeList
      End Get
      Set(ByVal value As ObservableCollection(Of DescriptionIntegerValuePair))
        If Equals(_CountTimeList, value) Then Return
        _CountTimeList = value

        OnPropertyChanged(nameof(CountTimeList))
      End Set
    End Property

#Region "Inventory Adjust Reasons"
    ''' <summary>
    ''' Begins with the id 0 "Unlisted" entry; ItemSelected hands a List copy to the editor view
    ''' model.
    ''' </summary>
    Private _InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)
    Public Overloads Property InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)
      Get
        Return _InventoryAdjustReasons
      End Get
      Set(ByVal value As ObservableCollection(Of InventoryAdjustReason))
        If Equals(_InventoryAdjustReasons, value) Then Return
        _InventoryAdjustReasons = value

        OnPropertyChanged(nameof(InventoryAdjustReasons))
      End Set
    End Property
#End Region

    Private _ReportText As String
    Public Overloads Property ReportText As String
      Get
        Return _ReportText
      End Get
      Set(ByVal value As String)
        If String.Equals(_ReportText, value, StringComparison.Ordinal) Then
          Return
        End If
        _ReportText = value

        OnPropertyChanged(nameof(ReportText))
      End Set
    End Property

    Private _QueryDate As Date
    Public Overloads Property QueryDate As Date
      Get
        Return _QueryDate
      End Get
      Set(ByVal value As Date)
        If Date.Equals(_QueryDate, value) Then
          Return
        End If
        _QueryDate = value

        OnPropertyChanged(NameOf(QueryDate))
      End Set
    End Property

    Private _SelectedItem As InventoryQuantityOnHand
    Public Overloads Property SelectedItem As InventoryQuantityOnHand
      Get
        Return _SelectedItem
      End Get
      Set(ByVal value As InventoryQuantityOnHand)
        If Equals(_SelectedItem, value) Then Return
        _SelectedItem = value

        OnPropertyChanged(NameOf(SelectedItem))
      End Set
    End Property

    ''' <summary>
    ''' Item type of ReorderQueryList; Value is the number stored in ReorderQueryTypeId.
    ''' </summary>
    Public Class ReorderQueryType
      Public Property Text As String
      Public Property Value As Integer
    End Class

    Public Class InventoryConfirmation
      Public Property ItemName As String
      Public Property Description As String
    End Class

  End Class


End Namespace
