' Backs an inventory shrinkage page by loading inventory reference lists and on-hand quantities
' through HttpClient, then exposing a filtered list and its total value for binding. InitialSetup
' must run first: it loads items, aisles, categories, suppliers, units and adjust reasons, then
' LoadItems enriches each on-hand row, and the category and reorder combos are built. Changing
' Filter, SelectedInventoryCategory or SelectedCountTime re-runs FilterList, which rebuilds
' InventoryQuantityOnHandListFiltered and TotalValueText. A list tap or a matched barcode resolves
' an inventory id and hands that row to the editor view model taken from the Ioc container. The
' matching page is then pushed with a WeakReferenceMessenger message.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.BarcodeScannerPage
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.Inventory
    Partial Public Class InventoryShrinkagePageViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' Wires both commands and starts ReorderQueryTypeId at 0, the "All" value used by
        ''' SetReorderQueryCombo. Any exception is logged, not rethrown, so the instance is still
        ''' returned.
        ''' </summary>
        Public Sub New()
            Try
                MainButtonCommand = New RelayCommand(Of String)(Sub(x) MainButtonClicked(x))
                ' The command parameter is converted with CInt before ItemSelected's Try runs. It
                ' must therefore be convertible to an integer inventory id.
                ItemSelectedCommand = New RelayCommand(Of Object)(Sub(x) ItemSelected(CInt(x)))
                _ReorderQueryTypeId = 0
                QueryDate = Now

            Catch ex As Exception
                ex.WriteErrorLog(".ctor")
            End Try
        End Sub

#Region "Properties"
        Private _selectedInventoryCategory As InventoryCategory

        ''' <summary>
        ''' FilterList reads InventoryCategoryId from this value without a null check. If it is
        ''' Nothing while items are loaded, the exception is logged and the filtered list keeps its
        ''' previous contents.
        ''' </summary>
        Public Property SelectedInventoryCategory As InventoryCategory
            Get
                Return _selectedInventoryCategory
            End Get
            Set(ByVal value As InventoryCategory)
                If Object.Equals(_selectedInventoryCategory, value) Then
                    Return
                End If

                _selectedInventoryCategory = value
                OnPropertyChanged(NameOf(SelectedInventoryCategory))
                FilterList()
            End Set
        End Property

        Private _selectedCountTime As Integer

        ''' <summary>
        ''' Values follow CountTimeList: -1 any, 0 monthly, 1 weekly, 2 bi-weekly. The field
        ''' defaults to 0, so setting -1 in InitialSetup raises a change and calls FilterList. On
        ''' first load that call returns at once, because no items are loaded yet.
        ''' </summary>
        Public Property SelectedCountTime As Integer
            Get
                Return _selectedCountTime
            End Get
            Set(ByVal value As Integer)
                If _selectedCountTime = value Then
                    Return
                End If

                _selectedCountTime = value
                OnPropertyChanged(NameOf(SelectedCountTime))
                FilterList()
            End Set
        End Property

        Private _filter As String
        ''' <summary>
        ''' The ordinal comparison means a case-only edit still re-filters, even though FilterList
        ''' matches case-insensitively.
        ''' </summary>
        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(ByVal value As String)
                If String.Equals(_filter, value, StringComparison.Ordinal) Then
                    Return
                End If

                _filter = value
                OnPropertyChanged(NameOf(Filter))
                FilterList()
            End Set
        End Property

        Private _MainButtonCommand As ICommand
        Public Property MainButtonCommand() As ICommand
            Get
                Return _MainButtonCommand
            End Get

            Set(ByVal value As ICommand)
                If Object.Equals(_MainButtonCommand, value) Then
                    Return
                End If

                _MainButtonCommand = value
                OnPropertyChanged(NameOf(MainButtonCommand))
            End Set
        End Property

        ''' <summary>
        ''' Holds the full set of rows from LoadItems. FilterList only reads it, and ItemSelected
        ''' looks rows up here rather than in the filtered list.
        ''' </summary>
        Private _InventoryQuantityOnHandListAll As ObservableCollection(Of InventoryQuantityOnHand)

        Public Property InventoryQuantityOnHandListAll As ObservableCollection(Of InventoryQuantityOnHand)
            Get
                Return _InventoryQuantityOnHandListAll
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryQuantityOnHand))
                If Object.Equals(_InventoryQuantityOnHandListAll, value) Then
                    Return
                End If

                _InventoryQuantityOnHandListAll = value
                OnPropertyChanged(NameOf(InventoryQuantityOnHandListAll))
            End Set
        End Property

        ''' <summary>
        ''' FilterList replaces this with a new collection each time rather than mutating it.
        ''' </summary>
        Private _InventoryQuantityOnHandListFiltered As ObservableCollection(Of InventoryQuantityOnHand)

        Public Property InventoryQuantityOnHandListFiltered As ObservableCollection(Of InventoryQuantityOnHand)
            Get
                Return _InventoryQuantityOnHandListFiltered
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryQuantityOnHand))
                If Object.Equals(_InventoryQuantityOnHandListFiltered, value) Then
                    Return
                End If

                _InventoryQuantityOnHandListFiltered = value
                OnPropertyChanged(NameOf(InventoryQuantityOnHandListFiltered))
            End Set
        End Property

        Private _InventoryItemsList As ObservableCollection(Of LormeTia.Inventory)

        Public Property InventoryItemsList As ObservableCollection(Of LormeTia.Inventory)
            Get
                Return _InventoryItemsList
            End Get
            Set(ByVal value As ObservableCollection(Of LormeTia.Inventory))
                If Object.Equals(_InventoryItemsList, value) Then
                    Return
                End If

                _InventoryItemsList = value
                OnPropertyChanged(NameOf(InventoryItemsList))
            End Set
        End Property

        ''' <summary>
        ''' Index 0 is always a placeholder with id 0 named "All Categories", added in InitialSetup
        ''' before the server categories.
        ''' </summary>
        Private _InventoryCategoriesList As ObservableCollection(Of InventoryCategory)

        Public Property InventoryCategoriesList As ObservableCollection(Of InventoryCategory)
            Get
                Return _InventoryCategoriesList
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryCategory))
                If Object.Equals(_InventoryCategoriesList, value) Then
                    Return
                End If

                _InventoryCategoriesList = value
                OnPropertyChanged(NameOf(InventoryCategoriesList))
            End Set
        End Property

        ''' <summary>
        ''' Holds the id 0 placeholder followed by only the categories that occur in
        ''' InventoryQuantityOnHandListAll, sorted by name.
        ''' </summary>
        Private _InventoryCategoriesInUseList As ObservableCollection(Of InventoryCategory)

        Public Property InventoryCategoriesInUseList As ObservableCollection(Of InventoryCategory)
            Get
                Return _InventoryCategoriesInUseList
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryCategory))
                If Object.Equals(_InventoryCategoriesInUseList, value) Then
                    Return
                End If

                _InventoryCategoriesInUseList = value
                OnPropertyChanged(NameOf(InventoryCategoriesInUseList))
            End Set
        End Property

        Private _InventorySuppliersList As ObservableCollection(Of Supplier)

        Public Property InventorySuppliersList As ObservableCollection(Of Supplier)
            Get
                Return _InventorySuppliersList
            End Get
            Set(ByVal value As ObservableCollection(Of Supplier))
                If Object.Equals(_InventorySuppliersList, value) Then
                    Return
                End If

                _InventorySuppliersList = value
                OnPropertyChanged(NameOf(InventorySuppliersList))
            End Set
        End Property

        Private _InventoryAislesList As ObservableCollection(Of InventoryAisle)

        Public Property InventoryAislesList As ObservableCollection(Of InventoryAisle)
            Get
                Return _InventoryAislesList
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryAisle))
                If Object.Equals(_InventoryAislesList, value) Then
                    Return
                End If

                _InventoryAislesList = value
                OnPropertyChanged(NameOf(InventoryAislesList))
            End Set
        End Property

        Private _InventoryUnitsList As ObservableCollection(Of InventoryUnit)

        Public Property InventoryUnitsList As ObservableCollection(Of InventoryUnit)
            Get
                Return _InventoryUnitsList
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryUnit))
                If Object.Equals(_InventoryUnitsList, value) Then
                    Return
                End If

                _InventoryUnitsList = value
                OnPropertyChanged(NameOf(InventoryUnitsList))
            End Set
        End Property

        Private _CountTimeList As List(Of DescriptionIntegerValuePair)

        Public Property CountTimeList As List(Of DescriptionIntegerValuePair)
            Get
                Return _CountTimeList
            End Get
            Set(ByVal value As List(Of DescriptionIntegerValuePair))
                If Object.Equals(_CountTimeList, value) Then
                    Return
                End If

                _CountTimeList = value
                OnPropertyChanged(NameOf(CountTimeList))
            End Set
        End Property

        ''' <summary>
        ''' After loading, index 0 is a placeholder reason with id 0. The whole list, placeholder
        ''' included, is handed to the editor on each selection.
        ''' </summary>
        Private _InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)

        Public Property InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)
            Get
                Return _InventoryAdjustReasons
            End Get
            Set(ByVal value As ObservableCollection(Of InventoryAdjustReason))
                If Object.Equals(_InventoryAdjustReasons, value) Then
                    Return
                End If

                _InventoryAdjustReasons = value
                OnPropertyChanged(NameOf(InventoryAdjustReasons))
            End Set
        End Property


        Private _ReportText As String
        Public Property ReportText As String
            Get
                Return _ReportText
            End Get
            Set(ByVal value As String)
                If String.Equals(_ReportText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ReportText = value
                OnPropertyChanged(NameOf(ReportText))
            End Set
        End Property

        Private _QueryDate As Date

        Public Property QueryDate As Date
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

        ''' <summary>
        ''' Text and value pair for the reorder combo. FilterList treats Value 0 as all items and 1
        ''' as low stock.
        ''' </summary>
        Public Class ReorderQueryType
            Public Property Text As String
            Public Property Value As Integer
        End Class


        Public Class InventoryConfirmation
            Public Property ItemName As String
            Public Property Description As String
        End Class


        Private _SelectedItem As InventoryQuantityOnHand

        Public Property SelectedItem As InventoryQuantityOnHand
            Get
                Return _SelectedItem
            End Get
            Set(ByVal value As InventoryQuantityOnHand)
                If Object.Equals(_SelectedItem, value) Then
                    Return
                End If

                _SelectedItem = value
                OnPropertyChanged(NameOf(SelectedItem))
            End Set
        End Property

        Private _ItemSelectedCommand As ICommand
        Public Property ItemSelectedCommand() As ICommand
            Get
                Return _ItemSelectedCommand
            End Get

            Set(ByVal value As ICommand)
                If Object.Equals(_ItemSelectedCommand, value) Then
                    Return
                End If

                _ItemSelectedCommand = value
                OnPropertyChanged(NameOf(ItemSelectedCommand))
            End Set
        End Property

        Private _ReorderQueryList As ObservableCollection(Of ReorderQueryType)

        Public Property ReorderQueryList As ObservableCollection(Of ReorderQueryType)
            Get
                Return _ReorderQueryList
            End Get
            Set(ByVal value As ObservableCollection(Of ReorderQueryType))
                If Object.Equals(_ReorderQueryList, value) Then
                    Return
                End If

                _ReorderQueryList = value
                OnPropertyChanged(NameOf(ReorderQueryList))
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other filter properties, this setter does not call FilterList. A new value
        ''' therefore only takes effect the next time filtering is triggered.
        ''' </summary>
        Private _ReorderQueryTypeId As Integer

        Public Property ReorderQueryTypeId As Integer
            Get
                Return _ReorderQueryTypeId
            End Get
            Set(ByVal value As Integer)
                If _ReorderQueryTypeId = value Then
                    Return
                End If

                _ReorderQueryTypeId = value
                OnPropertyChanged(NameOf(ReorderQueryTypeId))
            End Set
        End Property

        Private _TotalValueText As String

        Public Property TotalValueText As String
            Get
                Return _TotalValueText
            End Get
            Set(ByVal value As String)
                If String.Equals(_TotalValueText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _TotalValueText = value
                OnPropertyChanged(NameOf(TotalValueText))
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The values 0 and 1 set here must stay in step with the ReorderQueryTypeId checks in
        ''' FilterList.
        ''' </summary>
        Private Sub SetReorderQueryCombo(ByVal allText As String, ByVal lowStockText As String)
            Try
                Dim list = New List(Of ReorderQueryType)
                list.Add(New ReorderQueryType With {.Text = allText, .Value = 0})
                list.Add(New ReorderQueryType With {.Text = lowStockText, .Value = 1})
                ReorderQueryList = New ObservableCollection(Of ReorderQueryType)(list)
                list = Nothing
            Catch ex As Exception
                ex.WriteErrorLog(NameOf(SetReorderQueryCombo))
            End Try
        End Sub

        ''' <summary>
        ''' Applies, in order, the name text filter, the category and count-time filters, then the
        ''' reorder filter. The total is summed before the reorder filter is applied. For example,
        ''' with two matching rows valued 10 and 5 where only the second is low stock, Low Stock
        ''' shows one row but the total still reads 15. The method returns early until LoadItems has
        ''' filled InventoryQuantityOnHandListAll.
        ''' </summary>
        Public Sub FilterList()
            Try
                If (InventoryQuantityOnHandListAll Is Nothing) Then
                    Return
                End If
                Dim finalList = New List(Of InventoryQuantityOnHand)
                Dim totalValue As Double = 0

                Dim filtered As IEnumerable(Of InventoryQuantityOnHand)
                Dim filteredList = InventoryQuantityOnHandListAll.ToList()
                ' Len of Nothing is 0, so an unset Filter skips the name match. Matching is a
                ' case-insensitive substring test on ItemName.
                If (Len(Filter) > 0) Then
                    filteredList = filteredList.Where(Function(x) x.ItemName.ToLower().Contains(Filter.ToLower())).ToList()
                End If

                ' The "All Categories" placeholder has id 0, so it falls through to the branch
                ' below that ignores category.
                If SelectedInventoryCategory.InventoryCategoryId > 0 Then
                    If SelectedCountTime = -1 Then
                        filtered = filteredList.Where(Function(x) x.InventoryCategoryId = SelectedInventoryCategory.InventoryCategoryId)
                    Else
                        filtered = filteredList.Where(Function(x) x.InventoryCategoryId = SelectedInventoryCategory.InventoryCategoryId AndAlso x.CountTime = SelectedCountTime)
                    End If


                    ' The Where above is deferred, so the category and count-time tests are
                    ' evaluated during this loop.
                    For Each i In filtered
                        totalValue += i.QuantityRemainingValue
                        If ReorderQueryTypeId = 1 Then
                            ' Low stock means a positive ReorderLevel with QuantityRemaining at or
                            ' below it. For example, level 5 with 5 remaining is included, with 6
                            ' remaining it is not, and a level of 0 never qualifies.
                            If i.ReorderLevel > 0 AndAlso i.ReorderLevel >= i.QuantityRemaining Then
                                finalList.Add(i)
                            End If
                        ElseIf ReorderQueryTypeId = 0 Then
                            finalList.Add(i)
                        End If
                    Next
                    ' Jumps past the all-categories branch so the same rows are not counted or
                    ' added a second time.
                    GoTo jmp

                End If
                If SelectedCountTime = -1 Then
                    ' Keeps every row whose CountTime is -1 or higher, which is how "Any" is
                    ' expressed here.
                    filtered = filteredList.Where(Function(x) x.CountTime >= -1)
                Else
                    filtered = filteredList.Where(Function(x) x.CountTime = SelectedCountTime)
                End If
                For Each i In filtered
                    totalValue += i.QuantityRemainingValue
                    If ReorderQueryTypeId = 1 Then
                        If i.ReorderLevel > 0 AndAlso i.ReorderLevel >= i.QuantityRemaining Then
                            finalList.Add(i)
                        End If
                    ElseIf ReorderQueryTypeId = 0 Then
                        finalList.Add(i)
                    End If
                Next
jmp:
                ' FormatCurrency formats using the current culture's currency settings.
                TotalValueText = "Total Value: " & FormatCurrency(totalValue)
                ' A new collection instance makes the setter raise a change, so bound views
                ' refresh.
                InventoryQuantityOnHandListFiltered = New ObservableCollection(Of InventoryQuantityOnHand)(finalList)

            Catch ex As Exception
                ex.WriteErrorLog(NameOf(FilterList))

            End Try
        End Sub

        ''' <summary>
        ''' Collects the distinct category ids present in the loaded rows and looks up each name in
        ''' InventoryCategoriesList. Only those entries are sorted by name, and the result is placed
        ''' after a fresh "All Categories" entry. An id with no match gets a Nothing name, which
        ''' String.Compare sorts before any text. If rows themselves carry category 0, the lookup
        ''' finds the placeholder, so a second "All Categories" entry appears. If items failed to
        ''' load, the exception is logged and the list is left unchanged.
        ''' </summary>
        Private Sub GetCategoriesInUse()
            Try


                Dim tempListIds As New List(Of InventoryCategory)
                Dim tempListNames As New List(Of InventoryCategory)
                Dim i As InventoryCategory = New InventoryCategory
                i.InventoryCategoryId = 0
                i.InventoryCategory1 = "All Categories"
                tempListNames.Add(i)
                For Each j In (From x In InventoryQuantityOnHandListAll Select x.InventoryCategoryId).Distinct
                    ' Copies the loop variable into a local so the query below compares against
                    ' this iteration's id.
                    Dim k = j
                    i = New InventoryCategory
                    i.InventoryCategoryId = k
                    i.InventoryCategory1 = (From x In InventoryCategoriesList Where x.InventoryCategoryId = k Select x.InventoryCategory1).FirstOrDefault()
                    tempListIds.Add(i)
                Next

                ' Only the server-derived entries are sorted, so the placeholder added earlier
                ' stays first.
                tempListIds.Sort(Function(xx, yy) String.Compare(xx.InventoryCategory1, yy.InventoryCategory1))
                For Each m In tempListIds
                    tempListNames.Add(m)
                Next
                InventoryCategoriesInUseList = New ObservableCollection(Of InventoryCategory)(tempListNames)
                tempListNames = Nothing

            Catch ex As Exception
                ex.WriteErrorLog(NameOf(GetCategoriesInUse))
            End Try
        End Sub

        ''' <summary>
        ''' The id is lowercased, so "Barcode" and "barcode" both match. Any other id does nothing,
        ''' and a Nothing id throws on ToLower, which is caught and logged.
        ''' </summary>
        Private Sub MainButtonClicked(id As String)

            Dim c As String
            Try

                c = id.ToLower
                Select Case c
                    Case "barcode"
                        Dim b = Ioc.Default.GetRequiredService(Of BarcodeScannerPageViewModel)
                        ' Set on the container's scanner instance before the page is pushed, so
                        ' the scan is handled as a shrinkage.
                        b.BarcodeRequestType = BarcodeRequestType.InventoryShrinkage
                        ' Pushes the scanner page. Scans are expected to come back through
                        ' BarcodeScanned.
                        WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.BarcodeScanner})

                End Select

            Catch ex As Exception
                ex.WriteErrorLog("MainButtonClicked")
            End Try
        End Sub


        ''' <summary>
        ''' Looks the row up in the unfiltered list by inventory id. If none matches, Nothing is
        ''' still passed to the editor. The editor is configured through the container instance
        ''' before its page is pushed, so the page opens on this item. The adjust reasons are passed
        ''' as a List copy of the collection.
        ''' </summary>
        Private Sub ItemSelected(ByVal id As Integer)
            Try
                Dim i = (From x In InventoryQuantityOnHandListAll Where x.InventoryId = id).FirstOrDefault()
                Dim editorVm = Ioc.Default.GetRequiredService(Of InventoryShrinkageEditorPageViewModel)
                editorVm.SetItem(i, InventoryAdjustReasons.ToList())
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.InventoryShrinkageEditorPage})
            Catch ex As Exception
                ex.WriteErrorLog("ItemSelected")
            End Try
        End Sub

        ''' <summary>
        ''' Order matters here. Items and units must be loaded before LoadItems, which resolves unit
        ''' names through them. Categories must exist before GetCategoriesInUse names them. The
        ''' category is selected last, so the FilterList it triggers sees every list filled. Returns
        ''' True on success and False if a call here throws. LoadItems and
        ''' LoadInventoryAdjustReasons catch their own errors, so failures inside them still return
        ''' True.
        ''' </summary>
        Public Async Function InitialSetup() As Task(Of Boolean)


            Try
                Me.InventoryItemsList = New ObservableCollection(Of LormeTia.Inventory)(Await HttpClient.GetInventoryList())
                Dim iList As IEnumerable(Of InventoryCategory)

                Me.InventoryAislesList = New ObservableCollection(Of InventoryAisle)(Await HttpClient.GetInventoryAislesList())
                Dim inventoryCategoryList = Await HttpClient.GetInventoryCategoriesList()

                iList = inventoryCategoryList
                Me.InventoryCategoriesList = New ObservableCollection(Of InventoryCategory)()
                ' The placeholder id 0 is what FilterList reads as "all categories".
                Me.InventoryCategoriesList.Add(New InventoryCategory With {.InventoryCategoryId = 0, .InventoryCategory1 = "All Categories"})
                For Each i In iList

                    Me.InventoryCategoriesList.Add(i)
                Next
                Me.InventorySuppliersList = New ObservableCollection(Of Supplier)(Await HttpClient.GetInventorySuppliersList())
                Me.InventoryUnitsList = New ObservableCollection(Of InventoryUnit)(Await HttpClient.GetInventoryUnitsList())

                Await LoadInventoryAdjustReasons()

                Me.CountTimeList = New List(Of DescriptionIntegerValuePair)()
                Me.CountTimeList.Add(New DescriptionIntegerValuePair() With {.Description = "Any", .Value = -1})
                Me.CountTimeList.Add(New DescriptionIntegerValuePair() With {.Description = "Monthly", .Value = 0})
                Me.CountTimeList.Add(New DescriptionIntegerValuePair() With {.Description = "Weekly", .Value = 1})
                Me.CountTimeList.Add(New DescriptionIntegerValuePair() With {.Description = "Bi-Weekly", .Value = 2})
                ' Selects "Any" (-1) before any items are loaded.
                SelectedCountTime = -1
                Await LoadItems()

                SetReorderQueryCombo("All", "Low Stock")
                GetCategoriesInUse()

                ' Picks the placeholder at index 0. Its setter runs FilterList, producing the
                ' first filtered list and total.
                SelectedInventoryCategory = (From x In InventoryCategoriesList).FirstOrDefault()
                Return True
            Catch ex As Exception
                ex.WriteErrorLog(NameOf(InitialSetup))
            End Try
            ' Reached only after an exception has been caught and logged.
            Return False


        End Function

        Private Async Function LoadInventoryAdjustReasons() As Task
            Try
                Me.InventoryAdjustReasons = New ObservableCollection(Of InventoryAdjustReason)(Await HttpClient.GetInventoryAdjustReasons())
                ' The placeholder with id 0 is inserted after loading, so it always sits at index
                ' 0 ahead of the server reasons.
                Me.InventoryAdjustReasons.Insert(0, New InventoryAdjustReason With {.InventoryAdjustReasonId = 0, .InventoryAdjustReason1 = "Select the reason"})

            Catch ex As Exception
                ex.WriteErrorLog(NameOf(LoadInventoryAdjustReasons))
            End Try

        End Function

        ''' <summary>
        ''' Replaces InventoryQuantityOnHandListAll with fresh server data. It then clears each
        ''' row's physical counts and ResetToZero, resolves unit, pack and case names through the
        ''' row's inventory item, and sets a display text for CountTime. Nothing here calls
        ''' FilterList, so the caller has to trigger filtering afterwards.
        ''' </summary>
        Public Async Function LoadItems() As Task

            Try
                Dim monthly = "Monthly"
                Dim weekly = "Weekly"
                Dim bi = "Bi-Weekly"
                InventoryQuantityOnHandListAll = New ObservableCollection(Of InventoryQuantityOnHand)(Await HttpClient.GetInventoryQuantityOnHandList())

                For Each i In InventoryQuantityOnHandListAll
                    Dim id = i.InventoryId
                    ' Finds the unit id of the inventory item with the same InventoryId as this
                    ' on-hand row.
                    Dim invUnitID As Integer? = (From x In InventoryItemsList Where x.InventoryId = id Select x.InventoryUnitId).FirstOrDefault()
                    i.ResetToZero = False
                    i.PhysicalCountUnit = 0
                    i.PhysicalCountPack = 0
                    i.PhysicalCountCase = 0
                    ' When no unit matches, the ?. operator leaves the three names as Nothing
                    ' instead of throwing.
                    i.PhysicalCountUnitName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = invUnitID)?.InventoryUnit1
                    i.PhysicalCountPackName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = invUnitID)?.PackDescription
                    i.PhysicalCountCaseName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = invUnitID)?.CaseDescription

                    ' Only 0, 1 and 2 get a text. Any other CountTime keeps whatever CountTimeText
                    ' the row arrived with.
                    Select Case i.CountTime
                        Case 0
                            i.CountTimeText = monthly
                        Case 1
                            i.CountTimeText = weekly
                        Case 2
                            i.CountTimeText = bi
                    End Select
                Next
            Catch ex As Exception
                ex.WriteErrorLog(NameOf(LoadItems))
            End Try

        End Function

        ''' <summary>
        ''' Looks the barcode up as a SKU. A miss shows a red snackbar that includes the scanned
        ''' text. A hit pops the current page first and then calls ItemSelected, which pushes the
        ''' editor for that item.
        ''' </summary>
        Public Async Function BarcodeScanned(ByVal barcode As String) As Task
            Try

                Dim g = Await HttpClient.InventoryItemFromSku(barcode)
                If (g Is Nothing) Then
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = "Barcode not found: " & barcode, .TextColor = "white", .BackgroundColor = "red"})
                Else
                    WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    ItemSelected(g.InventoryId)
                End If

            Catch ex As Exception
                ex.WriteErrorLog(NameOf(BarcodeScanned))
            End Try
        End Function

#End Region

    End Class

End Namespace
