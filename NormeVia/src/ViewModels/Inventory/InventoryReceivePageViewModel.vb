' Drives a screen for receiving stock into inventory. At construction it loads reference lists and
' the item catalogue from the HTTP client, then lets the user narrow items by name and category
' and pick one by tap, SKU search or camera scan. Selecting an item through SelectedItem fetches
' its remaining quantity and cost, builds unit, pack and case choices, and opens the editor page.
' Saving converts the entered count to base units, posts it and refreshes the history. Navigation
' and user notices go out as messages on WeakReferenceMessenger. The _items, _users and Suppliers
' lists loaded by InitialSetup are the local lookups that later searches, filters and history
' passes rely on.
Imports CloudClient
Imports HttpClientAPI
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports NormeVia.ViewModels.BarcodeScannerPage

Namespace ViewModels.Inventory

''' <summary>
''' Property setters raise change notifications only when the value changes. Four of them also start
''' work: HistoryRowCount reloads history, FilterText and SelectedCategory refilter the list, and
''' SelectedItem loads details.
''' </summary>
Public Class InventoryReceivePageViewModel
    Inherits BaseViewModel


#Region "Variables"

    ''' <summary>
    ''' Users from the server, used only to turn the UserId on history rows into display names.
    ''' </summary>
    Private _users As List(Of User)
    ''' <summary>
    ''' Full, unfiltered item catalogue. FilterList derives ItemsFiltered from it, and every SKU, id
    ''' or name lookup searches it, so it is Nothing until InitialSetup loads it.
    ''' </summary>
    Private _items As List(Of LormeTia.Inventory)
    Private _selectedItem As LormeTia.Inventory
    Private _selectedCategory As InventoryCategory
    Private _filterText As String
    ''' <summary>
    ''' Used during setup to copy each item's aisle name onto the item.
    ''' </summary>
    Private _aisles As List(Of InventoryAisle)

    ''' <summary>
    ''' Translated labels fetched in InitialSetup and used to build the unit choices and the
    ''' row-count descriptions.
    ''' </summary>
    Private _unitText As String
    Private _packText As String
    Private _caseText As String
    Private _rowsText As String

    Private _historyRowCount As DescriptionIntegerValuePair

#End Region

#Region "Properties"

    Private _HistoryRowCountList As ObservableCollection(Of DescriptionIntegerValuePair)
    Public Property HistoryRowCountList() As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _HistoryRowCountList
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionIntegerValuePair))
            If Equals(_HistoryRowCountList, value) Then Return
            _HistoryRowCountList = value
            OnPropertyChanged(NameOf(HistoryRowCountList))
        End Set
    End Property

    ''' <summary>
    ''' Changing the selection reloads history with the chosen row count. GetHistory is started
    ''' without being awaited, so the setter returns before the new rows arrive.
    ''' </summary>
    Public Property HistoryRowCount As DescriptionIntegerValuePair
        Get
            Return _historyRowCount
        End Get
        Set(ByVal value As DescriptionIntegerValuePair)
            If Equals(_historyRowCount, value) Then Return
            _historyRowCount = value
            OnPropertyChanged()
            GetHistory()
        End Set
    End Property


    Private _History As ObservableCollection(Of InventoryReceived)
    Public Property History() As ObservableCollection(Of InventoryReceived)
        Get
            Return _History
        End Get
        Set(ByVal value As ObservableCollection(Of InventoryReceived))
            If Equals(_History, value) Then Return
            _History = value
            OnPropertyChanged(NameOf(History))
        End Set
    End Property

    Private _Barcode As String
    Public Property Barcode() As String
        Get
            Return _Barcode
        End Get
        Set(ByVal value As String)
            If String.Equals(_Barcode, value, StringComparison.Ordinal) Then Return
            _Barcode = value
            OnPropertyChanged(NameOf(Barcode))
        End Set
    End Property
    

    Private _SelectedItemUnit As DescriptionIntegerValuePair
    Public Property SelectedItemUnit() As DescriptionIntegerValuePair
        Get
            Return _SelectedItemUnit
        End Get
        Set(ByVal value As DescriptionIntegerValuePair)
            If Equals(_SelectedItemUnit, value) Then Return
            _SelectedItemUnit = value
            OnPropertyChanged(NameOf(SelectedItemUnit))
        End Set
    End Property

    Private _ItemUnits As ObservableCollection(Of DescriptionIntegerValuePair)
    Public Property ItemUnits() As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _ItemUnits
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionIntegerValuePair))
            If Equals(_ItemUnits, value) Then Return
            _ItemUnits = value
            OnPropertyChanged(NameOf(ItemUnits))
        End Set
    End Property


    ''' <summary>
    ''' Each change refilters ItemsFiltered at once. The ordinal comparison means a change in letter
    ''' case alone still counts as a change and refilters.
    ''' </summary>
    Public Property FilterText As String
        Get
            Return _filterText
        End Get
        Set(ByVal value As String)
            If String.Equals(_filterText, value, StringComparison.Ordinal) Then Return
            _filterText = value
            OnPropertyChanged()
            FilterList()
        End Set
    End Property


    Private _Suppliers As ObservableCollection(Of Supplier)
    Public Property Suppliers() As ObservableCollection(Of Supplier)
        Get
            Return _Suppliers
        End Get
        Set(ByVal value As ObservableCollection(Of Supplier))
            If Equals(_Suppliers, value) Then Return
            _Suppliers = value
            OnPropertyChanged(NameOf(Suppliers))
        End Set
    End Property


    Private _SelectedSupplier As Supplier
    Public Property SelectedSupplier() As Supplier
        Get
            Return _SelectedSupplier
        End Get
        Set(ByVal value As Supplier)
            If Equals(_SelectedSupplier, value) Then Return
            _SelectedSupplier = value
            OnPropertyChanged(NameOf(SelectedSupplier))
        End Set
    End Property


    ''' <summary>
    ''' Assigning an item starts UpdateSelectedItemDetails without awaiting it. An item with
    ''' InventoryId 0, or Nothing, is stored but loads no details, which is how the screen resets to
    ''' an empty selection.
    ''' </summary>
    Public Property SelectedItem As LormeTia.Inventory
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As LormeTia.Inventory)
            If Equals(_selectedItem, value) Then Return
            _selectedItem = value
            OnPropertyChanged()
            UpdateSelectedItemDetails()
        End Set
    End Property


    Private _ItemsFiltered As ObservableCollection(Of LormeTia.Inventory)
    Public Property ItemsFiltered() As ObservableCollection(Of LormeTia.Inventory)
        Get
            Return _ItemsFiltered
        End Get
        Set(ByVal value As ObservableCollection(Of LormeTia.Inventory))
            If Equals(_ItemsFiltered, value) Then Return
            _ItemsFiltered = value
            OnPropertyChanged(NameOf(ItemsFiltered))
        End Set
    End Property


    Private _Categories As ObservableCollection(Of InventoryCategory)
    Public Property Categories() As ObservableCollection(Of InventoryCategory)
        Get
            Return _Categories
        End Get
        Set(ByVal value As ObservableCollection(Of InventoryCategory))
            If Equals(_Categories, value) Then Return
            _Categories = value
            OnPropertyChanged(NameOf(Categories))
        End Set
    End Property


    ''' <summary>
    ''' The synthetic "All Categories" entry with id 0, inserted in InitialSetup, switches the
    ''' category filter off.
    ''' </summary>
    Public Property SelectedCategory As InventoryCategory
        Get
            Return _selectedCategory
        End Get
        Set(ByVal value As InventoryCategory)
            If Equals(_selectedCategory, value) Then Return
            _selectedCategory = value
            OnPropertyChanged()
            FilterList()
        End Set
    End Property


    ''' <summary>
    ''' The receipt being edited. A fresh one carrying the user and item ids is created each time an
    ''' item with valid pack sizes is selected.
    ''' </summary>
    Private _InventoryReceived As InventoryReceived
    Public Property InventoryReceived() As InventoryReceived
        Get
            Return _InventoryReceived
        End Get
        Set(ByVal value As InventoryReceived)
            If Equals(_InventoryReceived, value) Then Return
            _InventoryReceived = value
            OnPropertyChanged(NameOf(InventoryReceived))
        End Set
    End Property


    Private _SelectedUnit As InventoryUnit
    Public Property SelectedUnit() As InventoryUnit
        Get
            Return _SelectedUnit
        End Get
        Set(ByVal value As InventoryUnit)
            If Equals(_SelectedUnit, value) Then Return
            _SelectedUnit = value
            OnPropertyChanged(NameOf(SelectedUnit))
        End Set
    End Property


    Private _Units As ObservableCollection(Of InventoryUnit)
    Public Property Units() As ObservableCollection(Of InventoryUnit)
        Get
            Return _Units
        End Get
        Set(ByVal value As ObservableCollection(Of InventoryUnit))
            If Equals(_Units, value) Then Return
            _Units = value
            OnPropertyChanged(NameOf(Units))
        End Set
    End Property


    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand() As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Private _ItemSelectedCommand As ICommand
    Public Property ItemSelectedCommand() As ICommand
        Get
            Return _ItemSelectedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_ItemSelectedCommand, value) Then Return
            _ItemSelectedCommand = value
            OnPropertyChanged(NameOf(ItemSelectedCommand))
        End Set
    End Property

    Private _KeyboardEntry As Boolean
    Public Property KeyboardEntry() As Boolean
        Get
            Return _KeyboardEntry
        End Get
        Set(ByVal value As Boolean)
            If Not _KeyboardEntry = value Then
                _KeyboardEntry = value
                OnPropertyChanged(NameOf(KeyboardEntry))
            End If
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        Try
            ' Button ids are matched case-insensitively in MainButtonClicked. Because the lambda
            ' is an Async Sub, the command returns before the action finishes.
            MainButtonCommand = New RelayCommand(Of String)(
                Async Sub(x)
                    Await MainButtonClicked(x)
                End Sub)
            ' The command parameter is an item id. CInt throws on a non-numeric value, and an id
            ' absent from _items sets SelectedItem to Nothing.
            ItemSelectedCommand = New RelayCommand(Of Object)(Sub(y)
                                                                  Dim id = CInt(y)
                                                                  SelectedItem = (From x In _items Where x.InventoryId = id).FirstOrDefault
                                                              End Sub)
            ' InitialSetup runs on a pool thread, and the constructor blocks on Result until it
            ' completes, so the lists are loaded when construction returns. Running it off the
            ' calling thread keeps its awaits from needing the thread that is blocked.
            Dim tsk = Task.Run(Async Function()
                                   Return Await InitialSetup()
                               End Function)
            Dim result As Boolean = tsk.Result
        Catch ex As Exception
            ' A failure here is logged and construction still completes, leaving whatever was
            ' loaded so far in place.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds the six history size options from 100 to 100000 rows, each labelled with the
    ''' translated rows text, for example "500 Rows" with value 500.
    ''' </summary>
    Private Sub FillRowCountList()
        Try
            Dim x As DescriptionIntegerValuePair
            Dim lst As New List(Of DescriptionIntegerValuePair)
            x = New DescriptionIntegerValuePair
            x.Description = "100 " & _rowsText
            x.Value = 100
            lst.Add(x)
            x = New DescriptionIntegerValuePair
            x.Description = "500 " & _rowsText
            x.Value = 500
            lst.Add(x)
            x = New DescriptionIntegerValuePair
            x.Description = "1000 " & _rowsText
            x.Value = 1000
            lst.Add(x)
            x = New DescriptionIntegerValuePair
            x.Description = "5000 " & _rowsText
            x.Value = 5000
            lst.Add(x)
            x = New DescriptionIntegerValuePair
            x.Description = "10000 " & _rowsText
            x.Value = 10000
            lst.Add(x)
            x = New DescriptionIntegerValuePair
            x.Description = "100000 " & _rowsText
            x.Value = 100000
            lst.Add(x)
            HistoryRowCountList = New ObservableCollection(Of DescriptionIntegerValuePair)(lst)
            ' Picking the first option fires the HistoryRowCount setter, which loads the latest
            ' 100 history rows. This relies on _users, Suppliers and _items already being loaded.
            HistoryRowCount = (From A In HistoryRowCountList).FirstOrDefault
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds ItemsFiltered from _items in two passes. The first is a case-insensitive substring
    ''' match of the trimmed filter text on ItemName, and the second is a category match unless the
    ''' category is Nothing or id 0. For example, filter " cola " with category 0 keeps every item
    ''' whose name contains "cola" in any case.
    ''' </summary>
    Private Sub FilterList()
        Try
            ' Before setup loads the catalogue, the filtered list is simply empty.
            If _items Is Nothing Then
                ItemsFiltered = New ObservableCollection(Of LormeTia.Inventory)
            Else
                ' Starts from a copy of the whole catalogue, so a blank filter text keeps every
                ' item for the category pass.
                Dim lst As List(Of LormeTia.Inventory) = _items.ToList

                If Not FilterText Is Nothing AndAlso Len(Trim(FilterText)) > 0 Then
                    lst = New List(Of LormeTia.Inventory)(From x In _items Where x.ItemName.ToLower.Contains(_filterText.Trim.ToLower))
                End If

                If Not SelectedCategory Is Nothing AndAlso Not SelectedCategory.InventoryCategoryId = 0 Then
                    Dim qry = From x In lst Where x.InventoryCategoryId = _selectedCategory.InventoryCategoryId
                    ItemsFiltered = New ObservableCollection(Of LormeTia.Inventory)(qry)
                Else
                    ItemsFiltered = New ObservableCollection(Of LormeTia.Inventory)(lst)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads in a fixed order. Translated labels come first because FillRowCountList and
    ''' UpdateSelectedItemDetails use them. Then come users, aisles, units, suppliers and
    ''' categories, then the items, and last the default selections, the history and the filtered
    ''' list.
    ''' </summary>
    Private Async Function InitialSetup() As Task(Of Boolean)
        Try
            _unitText = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "Unit")
            _packText = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "Pack")
            _caseText = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "Case")
            _rowsText = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "Rows")
            _users = (Await HttpClient.UsersListAll(True)).ToList

            _aisles = (Await HttpClient.GetInventoryAislesList).ToList

            Units = New ObservableCollection(Of InventoryUnit)(Await HttpClient.GetInventoryUnitsList)
            ' Defaults to the first unit and the first supplier, or Nothing when the server
            ' returns none.
            SelectedUnit = If(_Units.Count > 0, (From x In _Units Select x).FirstOrDefault, Nothing)

            Suppliers = New ObservableCollection(Of Supplier)(Await HttpClient.GetInventorySuppliersList)
            SelectedSupplier = If(Suppliers.Count > 0, (From x In Suppliers).FirstOrDefault, Nothing)

            Categories = New ObservableCollection(Of InventoryCategory)(Await HttpClient.GetInventoryCategoriesList)
            ' The id 0 entry is placed first and selected, so the screen opens with no category
            ' filter.
            Dim allCategories As New InventoryCategory
            With allCategories
                .InventoryCategory1 = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "All Categories")
                .InventoryCategoryId = 0
            End With
            Categories.Insert(0, allCategories)
            ' This setter calls FilterList while _items is still Nothing, which gives an empty
            ' list until the FilterList call at the end of setup.
            SelectedCategory = (From v In Categories).FirstOrDefault

            _items = (Await HttpClient.GetInventoryList).ToList

            ' An item with no aisle id is matched against id 0, and an item whose aisle is not
            ' found gets a Nothing aisle name.
            For Each c As LormeTia.Inventory In _items
                Dim aisleId As Integer = c.AisleId.GetValueOrDefault
                c.AisleName = (From x In _aisles Where x.AisleId = aisleId Select x.AisleName).FirstOrDefault
            Next

            ' A blank item has InventoryId 0, so this sets the selection without loading details
            ' or opening the editor.
            SelectedItem = New LormeTia.Inventory
            Barcode = String.Empty
            InventoryReceived = New InventoryReceived
            FilterText = String.Empty
            FillRowCountList()
            FilterList()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Runs when an item with a positive InventoryId is selected. It refreshes the item's remaining
    ''' quantity and unit cost from the server. It then either rejects the item when pack sizes are
    ''' missing, or builds the unit choices, starts a new receipt and opens the editor page.
    ''' </summary>
    Private Async Function UpdateSelectedItemDetails() As Task

        Try
            If Not SelectedItem Is Nothing AndAlso SelectedItem.InventoryId > 0 Then

                'get qty remaining of selected item
                SelectedItem.QtyRemaining = Await HttpClient.GetInventoryItemQuantityRemaining(SelectedItem.InventoryId)

                'get cost
                SelectedItem.UnitCost = Await HttpClient.GetInventoryItemUnitCost(SelectedItem.InventoryId)

                'get unit names
                Dim lst As New ObservableCollection(Of DescriptionIntegerValuePair)
                Dim x As DescriptionIntegerValuePair
                ' The unit label is the item's unit name from Units, falling back to the
                ' translated Unit text when no unit matches.
                Dim unit = (From w In Units Where w.InventoryUnitId = SelectedItem.InventoryUnitId.Value Select w.InventoryUnit1).FirstOrDefault
                If unit Is Nothing Then unit = _unitText
                ' An unset or non-positive pack size would make the pack and case multipliers
                ' meaningless, so the user is told and the selection is cleared through the change
                ' action. That action sets an id-0 item, so it does not loop back here.
                If SelectedItem.ItemsPerPack Is Nothing OrElse SelectedItem.ItemsPerPack <= 0 Then

                    Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "The " & SelectedItem.ItemName & "  inventory item Items Per Pack field is not set. Open the item in the inventory item editor, enter a value for Items Per Pack and try again.", .BackgroundColor = "red", .TextColor = "white"})

                    Await MainButtonClicked("change")
                ElseIf SelectedItem.PacksPerCase Is Nothing OrElse SelectedItem.PacksPerCase <= 0 Then

                    Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "The " & SelectedItem.ItemName & "  inventory item Packs Per Case field is not set. Open the item in the inventory item editor, enter a value for Packs Per Case and try again.", .BackgroundColor = "red", .TextColor = "white"})

                    Await MainButtonClicked("change")

                Else
                    ' Each of the three choices carries the multiplier that converts an entered
                    ' count to base units. For ItemsPerPack 12 and PacksPerCase 4 they are Unit
                    ' (1), "Pack = 12 Unit" (12) and "Case = 48 Unit" (48), and the base unit is
                    ' preselected.
                    x = New DescriptionIntegerValuePair
                    With x
                        .Description = unit
                        .Value = 1
                    End With
                    SelectedItemUnit = x
                    lst.Add(x)
                    lst.Add(New DescriptionIntegerValuePair With {
                            .Description = _packText & " = " & SelectedItem.ItemsPerPack & " " & unit,
                            .Value = SelectedItem.ItemsPerPack.Value})
                    lst.Add(New DescriptionIntegerValuePair With {
                            .Description = _caseText & " = " & SelectedItem.ItemsPerPack * SelectedItem.PacksPerCase & " " & unit,
                            .Value = SelectedItem.ItemsPerPack.Value * SelectedItem.PacksPerCase.Value
                            })
                    OnPropertyChanged(NameOf(SelectedItemUnit))
                    ItemUnits = New ObservableCollection(Of DescriptionIntegerValuePair)(lst)

                    ' Starts a new receipt for the current user and this item, then pushes the
                    ' editor page.
                    InventoryReceived = New InventoryReceived With {
                        .UserId = CurrentUser.UserId,
                        .InventoryItemId = SelectedItem.InventoryId
                    }
                    Call WeakReferenceMessenger.Default.Send(Of XamarinPushMessage)(New XamarinPushMessage With {.PageType = XamarinPageType.InventoryReceiveEditorPage})
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Dispatches the screen's buttons by lower-cased id. Unknown ids do nothing, and a Nothing id
    ''' throws and is only logged.
    ''' </summary>
    Public Async Function MainButtonClicked(buttonId As String) As Task

        Try
            Select Case buttonId.ToLower
                Case "search"

                    ' Finds the first catalogue item whose pack, case or unit SKU exactly equals
                    ' the typed barcode.
                    SelectedItem = (From x In _items Where x.PackSKU = Barcode Or x.CaseSKU = Barcode Or x.UnitSKU = Barcode).FirstOrDefault
                    If SelectedItem Is Nothing Then
                        SelectedItem = New LormeTia.Inventory
                        Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = Await PosExtensions._translations.TranStr(eScreenID.GeneralInventoryScreen, "No matching inventory items found with unit, pack or case SKU = ") & _Barcode, .BackgroundColor = "red", .TextColor = "white"})
                        Exit Function
                    Else
                        ' The suggested quantity depends on which SKU matched, checked unit first.
                        ' A unit SKU gives 1, a pack SKU with ItemsPerPack 12 gives 12, and a case
                        ' SKU with 4 packs per case gives 48.
                        If SelectedItem.UnitSKU = Barcode Then

                            InventoryReceived.QtyReceived = 1
                        ElseIf SelectedItem.PackSKU = Barcode Then

                            InventoryReceived.QtyReceived = SelectedItem.ItemsPerPack
                        ElseIf SelectedItem.CaseSKU = Barcode Then

                            InventoryReceived.QtyReceived = SelectedItem.ItemsPerPack * SelectedItem.PacksPerCase
                        End If
                    End If
                    Exit Select
                Case "save"
                    Await AddEntry()
                    Exit Select
                Case "change"
                    ' Clearing to an id-0 item empties the selection without triggering a detail
                    ' load.
                    Barcode = ""
                    SelectedItem = New LormeTia.Inventory With {.InventoryId = 0}
                    Exit Select
                Case "barcode"
                    ' The request type is set on the container's scanner view model before its
                    ' page is pushed, so it is in place when that page appears.
                    Ioc.Default.GetRequiredService(Of BarcodeScannerPageViewModel).BarcodeRequestType = BarcodeRequestType.InventoryReceive
                    Call WeakReferenceMessenger.Default.Send(Of XamarinPushMessage)(New XamarinPushMessage With {.PageType = XamarinPageType.BarcodeScanner})
                    Exit Select
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Validates and saves the current receipt, converting the entered count into base units before
    ''' posting it.
    ''' </summary>
    Private Async Function AddEntry() As Task
        Try
            Dim qty As Double? = InventoryReceived.QtyReceived
            ' A missing, zero or negative quantity is rejected with a message, and nothing is
            ' saved.
            If qty Is Nothing OrElse qty <= 0 Then

                Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "Enter the quantity and try again", .BackgroundColor = "red", .TextColor = "white"})

            Else
                With InventoryReceived
                    ' Multiplying by the chosen unit's value gives base units. Entering 3 with
                    ' "Case = 48" selected stores 144, and the new stock starts with all 144
                    ' remaining.
                    .QtyReceived = .QtyReceived * SelectedItemUnit.Value
                    .QtyRemaining = .QtyReceived
                    ' Unit cost is the total cost spread over base units, for example TotalCost 72
                    ' over 144 gives 0.5, so this line must follow the conversion above.
                    .UnitCost = .TotalCost / .QtyReceived
                    .TimeDateStamp = Now
                    .SupplierId = SelectedSupplier.SupplierId
                    ' Len of Nothing is 0, so a blank or missing invoice number is stored as "-".
                    .InvoiceNumber = If(Len(.InvoiceNumber) > 0, .InvoiceNumber, "-")
                End With

                Await HttpClient.InventoryReceivedEntry(InventoryReceived)

                ' Refreshes the selected item and the history after posting. The confirmation uses
                ' qty captured before conversion, so it shows the count as entered, such as "3
                ' Case = 48 Unit".
                Await UpdateSelectedItemDetails()
                Await GetHistory()
                Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "Inventory received:  " & qty & " " & SelectedItemUnit.Description & " " & SelectedItem.ItemName, .BackgroundColor = "darkgreen", .TextColor = "white"})

                ' Resets the barcode, selection and receipt, then pops the editor page.
                Barcode = ""
                SelectedItem = New LormeTia.Inventory With {.InventoryId = 0}
                InventoryReceived = New InventoryReceived
                Call WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage)
            End If
        Catch ex As Exception
            ' A failure anywhere, including the post, is logged and shown to the user, and the
            ' screen is not reset or popped.
            ErrorLog.WriteErrorLog(ex)
            Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "Receive inventory error:  " & ex.Message, .BackgroundColor = "red", .TextColor = "white"})
        End Try
    End Function


    ''' <summary>
    ''' Loads the latest HistoryRowCount rows and fills in user, supplier and item names from the
    ''' local lists. An id without a match leaves that name as Nothing.
    ''' </summary>
    Private Async Function GetHistory() As Task
        Try

            ' Needs _historyRowCount to be set. FillRowCountList selects an option before the
            ' first load, and that selection is what triggers it.
            History = New ObservableCollection(Of InventoryReceived)(Await HttpClient.InventoryHistoryReceived(_historyRowCount.Value))

            For Each g As InventoryReceived In History
                Dim userId As Integer = g.UserId.GetValueOrDefault
                Dim supplierId As Integer = g.SupplierId.GetValueOrDefault
                Dim itemId As Integer = g.InventoryItemId.GetValueOrDefault
                g.UserName = (From x In _users Where x.UserId = userId Select x.FullNameFirstLast).FirstOrDefault
                g.Supplier = (From x In _Suppliers Where x.SupplierId = supplierId Select x.Supplier1).FirstOrDefault
                g.ItemName = (From x In _items Where x.InventoryId = itemId Select x.ItemName).FirstOrDefault
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function


    ''' <summary>
    ''' Handles a scan result. The server resolves the SKU to an item, the scanner page is popped,
    ''' and the matching catalogue entry is selected, which loads its details and opens the editor.
    ''' </summary>
    Public Async Function BarcodeScanned(barcode As String) As Task
        Try
            Dim m As LormeTia.Inventory = (Await HttpClient.InventoryItemFromSku(barcode))
            If Not m Is Nothing Then 'valid barcode, find the row inthe list
                Call WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage)
                ' The selection uses the local _items entry with the same id, not the returned
                ' object, so it is Nothing if the catalogue lacks that item.
                SelectedItem = (From x In _items Where x.InventoryId = m.InventoryId).FirstOrDefault
            Else
                Call WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = "Barcode not found: " & barcode, .TextColor = "white", .BackgroundColor = "red"})
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
