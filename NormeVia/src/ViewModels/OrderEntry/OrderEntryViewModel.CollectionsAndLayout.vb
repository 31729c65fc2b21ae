' Holds the bindable state the order-entry view reads: menu and bar collections, selection queues,
' discount and guest-check collections, layout widths and column indexes, visibility flags, editor
' and error text, and command references. Each property wraps a private underscore-prefixed field.
' Data moves the same way on every assignment: a caller sets the property, the setter stores the
' field, and OnPropertyChanged tells bound views to read it again. Apart from
' ChangeQuantityModifiersEnabled, whose setter also reaches ShowModifiersCommand, no setter
' touches another member. Properties share data only through objects that a caller assigns to more
' than one of them.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports WelsanexPosExtensions
Imports System.Collections.Concurrent

Imports Xamarin.Forms
Imports CloudClient.CloudClient
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports NormeVia.ViewModels.Base
Imports PortedRestaurantExtensions
Imports LormeTia.AppConstants
Imports PosExtensionsStandard
Imports MobileEntities
Imports Microsoft.AppCenter.Analytics


Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel


        ''' <summary>
        ''' Every setter in this class follows one pattern. It returns early when the value is
        ''' equal, stores the field, and then raises OnPropertyChanged. The field is written before
        ''' the notification so handlers that read the property back get the new value. Skipping
        ''' equal values keeps repeated assignments from making the view rebind.
        ''' </summary>
        Public Property MenuCategories As List(Of MenuCategory)
            Get
                Return _MenuCategories
            End Get
            Set(value As List(Of MenuCategory))
                ' Object.Equals falls back to reference equality for List(Of T). Adding, removing
                ' or reordering items in the current list therefore raises nothing, and the view
                ' only refreshes when a different list instance is assigned. Passing Nothing while
                ' the field is already Nothing is a no-op.
                If Object.Equals(_MenuCategories, value) Then
                    Return
                End If
                _MenuCategories = value
                ' NameOf ties the raised name to the property identifier, so renaming the property
                ' through the IDE renames the raised string too, and a listener matching on the
                ' name keeps finding it.
                OnPropertyChanged(NameOf(MenuCategories))
            End Set
        End Property

        ''' <summary>
        ''' The reference rule from MenuCategories applies here too. Filtering or sorting
        ''' RegularMenuItems in place raises nothing. Assigning a freshly built list, such as the
        ''' result of a Where followed by ToList, is a new instance and raises one notification.
        ''' </summary>
        Public Property RegularMenuItems As List(Of RegularMenu)
            Get
                Return _RegularMenuItems
            End Get
            Set(value As List(Of RegularMenu))
                If Object.Equals(_RegularMenuItems, value) Then
                    Return
                End If
                _RegularMenuItems = value
                OnPropertyChanged(NameOf(RegularMenuItems))
            End Set
        End Property

        ''' <summary>
        ''' BarRecipes and SelectedBarRecipes hold the same element type in separate fields. Nothing
        ''' here keeps the selected list a subset of this one. A BarRecipe object placed in both
        ''' lists is one shared object, so changing its members is visible through either list.
        ''' </summary>
        Public Property BarRecipes As List(Of BarRecipe)
            Get
                Return _BarRecipes
            End Get
            Set(value As List(Of BarRecipe))
                If Object.Equals(_BarRecipes, value) Then
                    Return
                End If
                _BarRecipes = value
                OnPropertyChanged(NameOf(BarRecipes))
            End Set
        End Property

        ''' <summary>
        ''' Changing a counter object's values, or adding a counter to the current list, raises
        ''' nothing for MenuItemCounters. The property notifies only when a different list instance
        ''' is assigned.
        ''' </summary>
        Public Property MenuItemCounters As List(Of MenuItemCounter)
            Get
                Return _MenuItemCounters
            End Get
            Set(value As List(Of MenuItemCounter))
                If Object.Equals(_MenuItemCounters, value) Then
                    Return
                End If
                _MenuItemCounters = value
                OnPropertyChanged(NameOf(MenuItemCounters))
            End Set
        End Property

        ''' <summary>
        ''' MenuCategoriesVisible is independent of MenuCategories, and assigning one never updates
        ''' the other. A category dropped from MenuCategories therefore stays in this queue until a
        ''' new queue is assigned here.
        ''' </summary>
        Public Property MenuCategoriesVisible As ConcurrentQueue(Of MenuCategory)
            Get
                Return _MenuCategoriesVisible
            End Get
            Set(value As ConcurrentQueue(Of MenuCategory))
                ' ConcurrentQueue raises no collection-change events, so items enqueued or
                ' dequeued in place reach the view only when a different queue instance is
                ' assigned. Enumerating a ConcurrentQueue yields a moment-in-time snapshot in
                ' insertion order. The same holds for every ConcurrentQueue property below.
                If Object.Equals(_MenuCategoriesVisible, value) Then
                    Return
                End If
                _MenuCategoriesVisible = value
                OnPropertyChanged(NameOf(MenuCategoriesVisible))
            End Set
        End Property


        ''' <summary>
        ''' TabletIDList and SearchResults share the element type DescriptionIntegerValuePair. If
        ''' the same list instance is assigned to both, each setter raises its own notification
        ''' once. After that, an in-place change made through one property shows up through the
        ''' other the next time it is read.
        ''' </summary>
        Public Property TabletIDList As List(Of DescriptionIntegerValuePair)
            Get
                Return _TabletIDList
            End Get
            Set(value As List(Of DescriptionIntegerValuePair))
                If Object.Equals(_TabletIDList, value) Then
                    Return
                End If
                _TabletIDList = value
                OnPropertyChanged(NameOf(TabletIDList))
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing while a list is stored raises a notification and leaves the getter
        ''' returning Nothing. A For Each over SearchResults after that assignment throws a
        ''' NullReferenceException.
        ''' </summary>
        Public Property SearchResults As List(Of DescriptionIntegerValuePair)
            Get
                Return _SearchResults
            End Get
            Set(value As List(Of DescriptionIntegerValuePair))
                If Object.Equals(_SearchResults, value) Then
                    Return
                End If
                _SearchResults = value
                OnPropertyChanged(NameOf(SearchResults))
            End Set
        End Property

        ''' <summary>
        ''' Two empty lists are different references, so replacing the selection with a new empty
        ''' list raises a notification even when the old list was also empty. For example, assigning
        ''' New List(Of BarRecipe) twice in a row raises twice.
        ''' </summary>
        Public Property SelectedBarRecipes As List(Of BarRecipe)
            Get
                Return _SelectedBarRecipes
            End Get
            Set(value As List(Of BarRecipe))
                If Object.Equals(_SelectedBarRecipes, value) Then
                    Return
                End If
                _SelectedBarRecipes = value
                OnPropertyChanged(NameOf(SelectedBarRecipes))
            End Set
        End Property

        ''' <summary>
        ''' Assigning new categories neither filters nor refreshes BarRecipes, because this setter
        ''' touches only its own field.
        ''' </summary>
        Public Property BarRecipeCategories As List(Of BarRecipeCategory)
            Get
                Return _BarRecipeCategories
            End Get
            Set(value As List(Of BarRecipeCategory))
                If Object.Equals(_BarRecipeCategories, value) Then
                    Return
                End If
                _BarRecipeCategories = value
                OnPropertyChanged(NameOf(BarRecipeCategories))
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the caller's list reference and makes no copy. A caller that keeps its
        ''' own reference and later adds a Ticket to it changes what CombineOrdersList returns, and
        ''' no notification is raised.
        ''' </summary>
        Public Property CombineOrdersList As List(Of Ticket)
            Get
                Return _CombineOrdersList
            End Get
            Set(value As List(Of Ticket))
                If Object.Equals(_CombineOrdersList, value) Then
                    Return
                End If
                _CombineOrdersList = value
                OnPropertyChanged(NameOf(CombineOrdersList))
            End Set
        End Property

        ''' <summary>
        ''' The list is stored exactly as passed, duplicates included. A User that appears twice in
        ''' the assigned list appears twice to anything bound to UsersListTransfer.
        ''' </summary>
        Public Property UsersListTransfer As List(Of User)
            Get
                Return _UsersListTransfer
            End Get
            Set(value As List(Of User))
                If Object.Equals(_UsersListTransfer, value) Then
                    Return
                End If
                _UsersListTransfer = value
                OnPropertyChanged(NameOf(UsersListTransfer))
            End Set
        End Property

        ''' <summary>
        ''' ConcurrentQueue removes items only from the front through TryDequeue. To remove one
        ''' particular BarOptional from the middle, build a new queue without it and assign it here,
        ''' which also triggers the refresh.
        ''' </summary>
        Public Property BarModifiersSelected As ConcurrentQueue(Of BarOptional)
            Get
                Return _BarModifiersSelected
            End Get
            Set(value As ConcurrentQueue(Of BarOptional))
                If Object.Equals(_BarModifiersSelected, value) Then
                    Return
                End If
                _BarModifiersSelected = value
                OnPropertyChanged(NameOf(BarModifiersSelected))
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live queue, so an item a caller enqueues through BarPrepSelected
        ''' lands in the stored instance immediately. Only the notification waits for a
        ''' reassignment.
        ''' </summary>
        Public Property BarPrepSelected As ConcurrentQueue(Of BarPrep)
            Get
                Return _BarPrepSelected
            End Get
            Set(value As ConcurrentQueue(Of BarPrep))
                If Object.Equals(_BarPrepSelected, value) Then
                    Return
                End If
                _BarPrepSelected = value
                OnPropertyChanged(NameOf(BarPrepSelected))
            End Set
        End Property

        Public Property DiscountsAllList As ObservableCollection(Of Discount)
            Get
                Return _DiscountsAllList
            End Get
            Set(value As ObservableCollection(Of Discount))
                ' ObservableCollection raises its own CollectionChanged, so in-place adds and
                ' removes update the view without passing through this setter. The setter matters
                ' only when the whole collection is swapped for another instance, and then the
                ' view rebinds to the new one.
                If Object.Equals(_DiscountsAllList, value) Then
                    Return
                End If
                ' The reference is stored as given, so the caller that built this
                ' ObservableCollection and this view model then modify the same instance.
                _DiscountsAllList = value
                OnPropertyChanged(NameOf(DiscountsAllList))
            End Set
        End Property

        ''' <summary>
        ''' DiscountsAllList and DiscountsCurrentList are separate collections, so a Discount added
        ''' to one is not added to the other. ObservableCollection reports only adds, removes,
        ''' moves, replacements and resets. Changing a field inside a Discount therefore raises
        ''' nothing from either collection.
        ''' </summary>
        Public Property DiscountsCurrentList As ObservableCollection(Of Discount)
            Get
                Return _DiscountsCurrentList
            End Get
            Set(value As ObservableCollection(Of Discount))
                If Object.Equals(_DiscountsCurrentList, value) Then
                    Return
                End If
                _DiscountsCurrentList = value
                OnPropertyChanged(NameOf(DiscountsCurrentList))
            End Set
        End Property


        ''' <summary>
        ''' RetailSearchResultsList and RegularMenuSelected both hold RegularMenu items, and an item
        ''' enqueued in both is one shared object. ConcurrentQueue does no duplicate check, so
        ''' enqueuing the same item twice into one queue keeps both entries.
        ''' </summary>
        Public Property RetailSearchResultsList As ConcurrentQueue(Of RegularMenu)
            Get
                Return _RetailSearchResultsList
            End Get
            Set(value As ConcurrentQueue(Of RegularMenu))
                If Object.Equals(_RetailSearchResultsList, value) Then
                    Return
                End If
                _RetailSearchResultsList = value
                OnPropertyChanged(NameOf(RetailSearchResultsList))
            End Set
        End Property

        ''' <summary>
        ''' Adding or removing ModifierGroupsSelected entries in place does not reach the view. The
        ''' view sees the change only after a new list is assigned.
        ''' </summary>
        Public Property RegularMenuItemModifierGroupsSelected As List(Of ModifierGroupsSelected)
            Get
                Return _RegularMenuItemModifierGroupsSelected
            End Get
            Set(value As List(Of ModifierGroupsSelected))
                If Object.Equals(_RegularMenuItemModifierGroupsSelected, value) Then
                    Return
                End If
                _RegularMenuItemModifierGroupsSelected = value
                OnPropertyChanged(NameOf(RegularMenuItemModifierGroupsSelected))
            End Set
        End Property


        ''' <summary>
        ''' Assigning Nothing stores Nothing and raises a notification. From then on the getter
        ''' returns Nothing, and calling Enqueue on that result throws a NullReferenceException.
        ''' </summary>
        Public Property BarMenuSelected As ConcurrentQueue(Of BarMenu)
            Get
                Return _BarMenuSelected
            End Get
            Set(value As ConcurrentQueue(Of BarMenu))
                If Object.Equals(_BarMenuSelected, value) Then
                    Return
                End If
                _BarMenuSelected = value
                OnPropertyChanged(NameOf(BarMenuSelected))
            End Set
        End Property

        ''' <summary>
        ''' The queue passed here is stored as the same instance. The code that supplied it and this
        ''' view model then enqueue into one shared queue.
        ''' </summary>
        Public Property RegularMenuSelected As ConcurrentQueue(Of RegularMenu)
            Get
                Return _RegularMenuSelected
            End Get
            Set(value As ConcurrentQueue(Of RegularMenu))
                If Object.Equals(_RegularMenuSelected, value) Then
                    Return
                End If
                _RegularMenuSelected = value
                OnPropertyChanged(NameOf(RegularMenuSelected))
            End Set
        End Property

        ''' <summary>
        ''' The printer list and MiscPrepPrinterCommand are set independently. Replacing the list
        ''' neither replaces the command nor re-queries it, and reassigning the command leaves the
        ''' list unchanged.
        ''' </summary>
        Public Property MiscPrepPrinters As List(Of PrepPrinter)
            Get
                Return _MiscPrepPrinters
            End Get
            Set(value As List(Of PrepPrinter))
                If Object.Equals(_MiscPrepPrinters, value) Then
                    Return
                End If
                _MiscPrepPrinters = value
                OnPropertyChanged(NameOf(MiscPrepPrinters))
            End Set
        End Property

        ''' <summary>
        ''' GuestCheckList through GuestCheckList5 are five separate properties with identical
        ''' setters. A GuestCheck object may sit in more than one of them. If one
        ''' ObservableCollection instance is assigned to two of these properties, an add through
        ''' either one raises CollectionChanged for both bindings.
        ''' </summary>
        Public Property GuestCheckList As ObservableCollection(Of GuestCheck)
            Get
                Return _GuestCheckList
            End Get
            Set(value As ObservableCollection(Of GuestCheck))
                If Object.Equals(_GuestCheckList, value) Then
                    Return
                End If
                _GuestCheckList = value
                OnPropertyChanged(NameOf(GuestCheckList))
            End Set
        End Property

        Public Property GuestCheckList2 As ObservableCollection(Of GuestCheck)
            Get
                Return _GuestCheckList2
            End Get
            Set(value As ObservableCollection(Of GuestCheck))
                If Object.Equals(_GuestCheckList2, value) Then
                    Return
                End If
                _GuestCheckList2 = value
                OnPropertyChanged(NameOf(GuestCheckList2))
            End Set
        End Property

        Public Property GuestCheckList3 As ObservableCollection(Of GuestCheck)
            Get
                Return _GuestCheckList3
            End Get
            Set(value As ObservableCollection(Of GuestCheck))
                If Object.Equals(_GuestCheckList3, value) Then
                    Return
                End If
                _GuestCheckList3 = value
                OnPropertyChanged(NameOf(GuestCheckList3))
            End Set
        End Property

        Public Property GuestCheckList4 As ObservableCollection(Of GuestCheck)
            Get
                Return _GuestCheckList4
            End Get
            Set(value As ObservableCollection(Of GuestCheck))
                If Object.Equals(_GuestCheckList4, value) Then
                    Return
                End If
                _GuestCheckList4 = value
                OnPropertyChanged(NameOf(GuestCheckList4))
            End Set
        End Property

        ''' <summary>
        ''' Assigning the collection GuestCheckList5 already holds does nothing. To make bound views
        ''' reload, assign a new instance, or call Clear on the current one, which raises a Reset,
        ''' and then add the items again.
        ''' </summary>
        Public Property GuestCheckList5 As ObservableCollection(Of GuestCheck)
            Get
                Return _GuestCheckList5
            End Get
            Set(value As ObservableCollection(Of GuestCheck))
                If Object.Equals(_GuestCheckList5, value) Then
                    Return
                End If
                _GuestCheckList5 = value
                OnPropertyChanged(NameOf(GuestCheckList5))
            End Set
        End Property

        Public Property Column0Width As Integer
            Get
                Return _Column0Width
            End Get
            Set(value As Integer)
                ' Integer fields start at 0, so assigning 0 before any other value is skipped and
                ' raises no notification. This applies to every width, column and grid-count
                ' property in this class.
                If _Column0Width = value Then
                    Return
                End If
                _Column0Width = value
                OnPropertyChanged(NameOf(Column0Width))
            End Set
        End Property

        ''' <summary>
        ''' Column0Width, Column1Width and Column2Width are stored and raised separately, and
        ''' nothing here sums or balances them. Setting all three raises three notifications in
        ''' assignment order. A handler running on the first one reads the other two widths with
        ''' their old values.
        ''' </summary>
        Public Property Column1Width As Integer
            Get
                Return _Column1Width
            End Get
            Set(value As Integer)
                If _Column1Width = value Then
                    Return
                End If
                _Column1Width = value
                OnPropertyChanged(NameOf(Column1Width))
            End Set
        End Property

        Public Property Column2Width As Integer
            Get
                Return _Column2Width
            End Get
            Set(value As Integer)
                If _Column2Width = value Then
                    Return
                End If
                _Column2Width = value
                OnPropertyChanged(NameOf(Column2Width))
            End Set
        End Property

        ''' <summary>
        ''' The setter does no clamping. A width of -50 is stored and raised unchanged, and anything
        ''' bound to GuestCheckColumnWidth receives -50.
        ''' </summary>
        Public Property GuestCheckColumnWidth As Integer
            Get
                Return _GuestCheckColumnWidth
            End Get
            Set(value As Integer)
                If _GuestCheckColumnWidth = value Then
                    Return
                End If
                _GuestCheckColumnWidth = value
                OnPropertyChanged(NameOf(GuestCheckColumnWidth))
            End Set
        End Property


        Public Property MenuCategoriesColumnWidth As Integer
            Get
                Return _MenuCategoriesColumnWidth
            End Get
            Set(value As Integer)
                If _MenuCategoriesColumnWidth = value Then
                    Return
                End If
                _MenuCategoriesColumnWidth = value
                OnPropertyChanged(NameOf(MenuCategoriesColumnWidth))
            End Set
        End Property

        ''' <summary>
        ''' Integer comparison is exact. A recomputed width of 300 replacing 300 is skipped, while
        ''' 300 changing to 301 stores the new value and raises a notification.
        ''' </summary>
        Public Property MenuItemsColumnWidth As Integer
            Get
                Return _MenuItemsColumnWidth
            End Get
            Set(value As Integer)
                If _MenuItemsColumnWidth = value Then
                    Return
                End If
                _MenuItemsColumnWidth = value
                OnPropertyChanged(NameOf(MenuItemsColumnWidth))
            End Set
        End Property

        Public Property StopTimerButtonVisible As Boolean
            Get
                Return _StopTimerButtonVisible
            End Get
            Set(value As Boolean)
                ' Boolean fields start False, so the first assignment of False is skipped and the
                ' view keeps its initial binding.
                If _StopTimerButtonVisible = value Then
                    Return
                End If
                _StopTimerButtonVisible = value
                OnPropertyChanged(NameOf(StopTimerButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' StopTimerButtonVisible and StopTimerConfirmationVisible are independent flags. Neither
        ''' setter hides the other element, so both can be True at the same time.
        ''' </summary>
        Public Property StopTimerConfirmationVisible As Boolean
            Get
                Return _StopTimerConfirmationVisible
            End Get
            Set(value As Boolean)
                If _StopTimerConfirmationVisible = value Then
                    Return
                End If
                _StopTimerConfirmationVisible = value
                OnPropertyChanged(NameOf(StopTimerConfirmationVisible))
            End Set
        End Property

        Public Property TimeBasedOrderItemStart As Date
            Get
                Return _TimeBasedOrderItemStart
            End Get
            Set(value As Date)
                ' Date.Equals compares ticks only and ignores Kind. For example, 10:00 local and
                ' 10:00 UTC count as equal here, so the assignment is skipped and the new Kind is
                ' never stored. Before the first assignment this field holds Date.MinValue.
                If Date.Equals(_TimeBasedOrderItemStart, value) Then
                    Return
                End If
                _TimeBasedOrderItemStart = value
                OnPropertyChanged(NameOf(TimeBasedOrderItemStart))
            End Set
        End Property

        Public Property StopTimerTimeElapsed As String
            Get
                Return _StopTimerTimeElapsed
            End Get
            Set(value As String)
                ' String.Equals here is ordinal and case-sensitive, and Nothing is not equal to an
                ' empty string. Switching between Nothing and "" still raises a notification, and
                ' so does changing "abc" to "ABC".
                If String.Equals(_StopTimerTimeElapsed, value) Then
                    Return
                End If
                ' The elapsed text is stored as given. Nothing here derives it from
                ' TimeBasedOrderItemStart, so the two match only if callers update both.
                _StopTimerTimeElapsed = value
                OnPropertyChanged(NameOf(StopTimerTimeElapsed))
            End Set
        End Property

        Public Property RetailInventoryVerificationInfo As VerifyRetailInventoryResult
            Get
                Return _RetailInventoryVerificationInfo
            End Get
            Set(value As VerifyRetailInventoryResult)
                ' When the stored value is not Nothing, Object.Equals defers to the type's own
                ' Equals. If VerifyRetailInventoryResult overrides Equals, a distinct result that
                ' compares equal is ignored and the earlier instance stays in place.
                If Object.Equals(_RetailInventoryVerificationInfo, value) Then
                    Return
                End If
                _RetailInventoryVerificationInfo = value
                OnPropertyChanged(NameOf(RetailInventoryVerificationInfo))
            End Set
        End Property

        Public Property ModifierHeadersGridRows As Integer
            Get
                Return _ModifierHeadersGridRows
            End Get
            Set(value As Integer)
                If _ModifierHeadersGridRows = value Then
                    Return
                End If
                _ModifierHeadersGridRows = value
                OnPropertyChanged(NameOf(ModifierHeadersGridRows))
            End Set
        End Property

        ''' <summary>
        ''' Rows and columns are raised separately. After ModifierHeadersGridRows is set to 2 and
        ''' then ModifierHeadersGridColumns to 3, a handler running on the first notification still
        ''' reads the previous column count. Neither setter relates the grid size to the number of
        ''' items in ModifierGroupHeaders.
        ''' </summary>
        Public Property ModifierHeadersGridColumns As Integer
            Get
                Return _ModifierHeadersGridColumns
            End Get
            Set(value As Integer)
                If _ModifierHeadersGridColumns = value Then
                    Return
                End If
                _ModifierHeadersGridColumns = value
                OnPropertyChanged(NameOf(ModifierHeadersGridColumns))
            End Set
        End Property

        Public Property ModifierGroupSelectedCommand As ICommand
            Get
                Return _ModifierGroupSelectedCommand
            End Get
            Set(value As ICommand)
                ' Command instances are compared by reference. A new command object replaces the
                ' bound one and raises a notification even when it wraps the same action.
                ' Reassigning the same instance does nothing.
                If Object.Equals(_ModifierGroupSelectedCommand, value) Then
                    Return
                End If
                _ModifierGroupSelectedCommand = value
                OnPropertyChanged(NameOf(ModifierGroupSelectedCommand))
            End Set
        End Property

        ''' <summary>
        ''' Replacing the headers collection does not clear SelectedModifierGroup. The selected
        ''' group can be absent from the new collection until a caller assigns a new selection.
        ''' </summary>
        Public Property ModifierGroupHeaders As ObservableCollection(Of OptionalGroup)
            Get
                Return _ModifierGroupHeaders
            End Get
            Set(value As ObservableCollection(Of OptionalGroup))
                If Object.Equals(_ModifierGroupHeaders, value) Then
                    Return
                End If
                _ModifierGroupHeaders = value
                OnPropertyChanged(NameOf(ModifierGroupHeaders))
            End Set
        End Property

        Public Property SelectedModifierGroup As OptionalGroup
            Get
                Return _SelectedModifierGroup
            End Get
            Set(value As OptionalGroup)
                ' The same rule applies to OptionalGroup. A different group object that compares
                ' equal leaves the earlier instance selected and raises no notification.
                If Object.Equals(_SelectedModifierGroup, value) Then
                    Return
                End If
                _SelectedModifierGroup = value
                OnPropertyChanged(NameOf(SelectedModifierGroup))
            End Set
        End Property

        ''' <summary>
        ''' SelectedModifierLevels and SelectedModifiers are separate from SelectedModifierGroup.
        ''' Choosing a different group does not replace them here, and they keep their contents
        ''' until they are assigned.
        ''' </summary>
        Public Property SelectedModifierLevels As ObservableCollection(Of OptionalLevel)
            Get
                Return _SelectedModifierLevels
            End Get
            Set(value As ObservableCollection(Of OptionalLevel))
                If Object.Equals(_SelectedModifierLevels, value) Then
                    Return
                End If
                _SelectedModifierLevels = value
                OnPropertyChanged(NameOf(SelectedModifierLevels))
            End Set
        End Property

        ''' <summary>
        ''' Because the collection is observable, adding an _Optional to the current instance
        ''' updates bound views without passing through this setter.
        ''' </summary>
        Public Property SelectedModifiers As ObservableCollection(Of _Optional)
            Get
                Return _SelectedModifiers
            End Get
            Set(value As ObservableCollection(Of _Optional))
                If Object.Equals(_SelectedModifiers, value) Then
                    Return
                End If
                _SelectedModifiers = value
                OnPropertyChanged(NameOf(SelectedModifiers))
            End Set
        End Property

        Public Property SplitByGuestConfirmCommand As ICommand
            Get
                Return _SplitByGuestConfirmCommand
            End Get
            Set(value As ICommand)
                If Object.Equals(_SplitByGuestConfirmCommand, value) Then
                    Return
                End If
                _SplitByGuestConfirmCommand = value
                OnPropertyChanged(NameOf(SplitByGuestConfirmCommand))
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to a command property raises a notification and leaves the bound
        ''' control with no command. A caller that then invokes Execute on the getter's result
        ''' throws a NullReferenceException.
        ''' </summary>
        Public Property RewardsLookupMethodCommand As ICommand
            Get
                Return _RewardsLookupMethodCommand
            End Get
            Set(value As ICommand)
                If Object.Equals(_RewardsLookupMethodCommand, value) Then
                    Return
                End If
                _RewardsLookupMethodCommand = value
                OnPropertyChanged(NameOf(RewardsLookupMethodCommand))
            End Set
        End Property

        ''' <summary>
        ''' Each command property notifies only under its own name. Replacing MiscTaxRateCommand
        ''' tells nothing bound to MiscPrepPrinterCommand or the other command properties.
        ''' </summary>
        Public Property MiscTaxRateCommand As ICommand
            Get
                Return _MiscTaxRateCommand
            End Get
            Set(value As ICommand)
                If Object.Equals(_MiscTaxRateCommand, value) Then
                    Return
                End If
                _MiscTaxRateCommand = value
                OnPropertyChanged(NameOf(MiscTaxRateCommand))
            End Set
        End Property

        Public Property MiscPrepPrinterCommand As ICommand
            Get
                Return _MiscPrepPrinterCommand
            End Get
            Set(value As ICommand)
                If Object.Equals(_MiscPrepPrinterCommand, value) Then
                    Return
                End If
                _MiscPrepPrinterCommand = value
                OnPropertyChanged(NameOf(MiscPrepPrinterCommand))
            End Set
        End Property

        ''' <summary>
        ''' ItemEditorVisible and RegularMenuItemEditorVisible are separate flags with no coupling
        ''' here. Setting one to True leaves the other as it was, so both can be True together.
        ''' </summary>
        Public Property ItemEditorVisible As Boolean
            Get
                Return _ItemEditorVisible
            End Get
            Set(value As Boolean)
                If _ItemEditorVisible = value Then
                    Return
                End If
                _ItemEditorVisible = value
                OnPropertyChanged(NameOf(ItemEditorVisible))
            End Set
        End Property

        ''' <summary>
        ''' Comparison is exact, so whitespace counts. Changing "Edit" to "Edit " stores the new
        ''' header and raises a notification.
        ''' </summary>
        Public Property EditorHeader As String
            Get
                Return _EditorHeader
            End Get
            Set(value As String)
                If String.Equals(_EditorHeader, value) Then
                    Return
                End If
                _EditorHeader = value
                OnPropertyChanged(NameOf(EditorHeader))
            End Set
        End Property

        Public Property RegularMenuItemEditorVisible As Boolean
            Get
                Return _RegularMenuItemEditorVisible
            End Get
            Set(value As Boolean)
                If _RegularMenuItemEditorVisible = value Then
                    Return
                End If
                _RegularMenuItemEditorVisible = value
                OnPropertyChanged(NameOf(RegularMenuItemEditorVisible))
            End Set
        End Property

        ''' <summary>
        ''' Object.Equals compares against the stored object itself. Changing properties on the
        ''' RegularMenu already held raises nothing for EditRegularMenuItem, and only assigning a
        ''' different object that compares unequal notifies.
        ''' </summary>
        Public Property EditRegularMenuItem As RegularMenu
            Get
                Return _EditRegularMenuItem
            End Get
            Set(value As RegularMenu)
                If Object.Equals(_EditRegularMenuItem, value) Then
                    Return
                End If
                _EditRegularMenuItem = value
                OnPropertyChanged(NameOf(EditRegularMenuItem))
            End Set
        End Property

        ''' <summary>
        ''' Only the Boolean is stored. Unlike ChangeQuantityModifiersEnabled, no command's
        ''' CanExecute is re-queried here, so anything relying on this value must read the property
        ''' through its binding.
        ''' </summary>
        Public Property RecallButtonEnabled As Boolean
            Get
                Return _RecallButtonEnabled
            End Get
            Set(value As Boolean)
                If _RecallButtonEnabled = value Then
                    Return
                End If
                _RecallButtonEnabled = value
                OnPropertyChanged(NameOf(RecallButtonEnabled))
            End Set
        End Property

        ''' <summary>
        ''' The backing field is _changeQuantityModifiersEnabled, written with a lower-case c. VB
        ''' identifiers are case-insensitive, so only the leading underscore separates the field
        ''' name from the property name.
        ''' </summary>
        Public Property ChangeQuantityModifiersEnabled As Boolean
            Get
                Return _changeQuantityModifiersEnabled
            End Get
            Set(value As Boolean)
                If _changeQuantityModifiersEnabled = value Then
                    Return
                End If
                _changeQuantityModifiersEnabled = value
                OnPropertyChanged(NameOf(ChangeQuantityModifiersEnabled))
                ' The command's CanExecute is re-queried only after the field is stored and the
                ' change is raised, so the command sees the new value. The call sits after the
                ' equality check, so assigning the same value again does not refresh the command's
                ' enabled state. ShowModifiersCommand must already be assigned by the time this
                ' value first changes, because calling a method on Nothing throws.
                ShowModifiersCommand.NotifyCanExecuteChanged()
            End Set
        End Property

        ''' <summary>
        ''' Zero and negative zero compare equal as Doubles. If the field holds 0.0, assigning -0.0
        ''' is skipped and the sign is never stored.
        ''' </summary>
        Public Property AndroidButtonImageSize As Double
            Get
                Return _AndroidButtonImageSize
            End Get
            Set(value As Double)
                ' No Double value equals NaN, not even NaN itself, so assigning NaN stores it and
                ' raises a notification every time.
                If _AndroidButtonImageSize = value Then
                    Return
                End If
                _AndroidButtonImageSize = value
                OnPropertyChanged(NameOf(AndroidButtonImageSize))
            End Set
        End Property

        ''' <summary>
        ''' Column indexes are stored with no bounds check and no uniqueness check.
        ''' GuestCheckColumn, MenuCategoriesColumn and MenuItemsColumn can all be set to 1, and each
        ''' setter accepts it.
        ''' </summary>
        Public Property GuestCheckColumn As Integer
            Get
                Return _GuestCheckColumn
            End Get
            Set(value As Integer)
                If _GuestCheckColumn = value Then
                    Return
                End If
                _GuestCheckColumn = value
                OnPropertyChanged(NameOf(GuestCheckColumn))
            End Set
        End Property

        Public Property MenuCategoriesColumn As Integer
            Get
                Return _MenuCategoriesColumn
            End Get
            Set(value As Integer)
                If _MenuCategoriesColumn = value Then
                    Return
                End If
                _MenuCategoriesColumn = value
                OnPropertyChanged(NameOf(MenuCategoriesColumn))
            End Set
        End Property

        Public Property MenuItemsColumn As Integer
            Get
                Return _MenuItemsColumn
            End Get
            Set(value As Integer)
                If _MenuItemsColumn = value Then
                    Return
                End If
                _MenuItemsColumn = value
                OnPropertyChanged(NameOf(MenuItemsColumn))
            End Set
        End Property

        ''' <summary>
        ''' Every keypad change that alters the text raises a notification. For example, "12"
        ''' becoming "123" raises once, and going from Nothing to "" also raises once.
        ''' </summary>
        Public Property RewardsCardNumberPadText As String
            Get
                Return _RewardsCardNumberPadText
            End Get
            Set(value As String)
                If String.Equals(_RewardsCardNumberPadText, value) Then
                    Return
                End If
                _RewardsCardNumberPadText = value
                OnPropertyChanged(NameOf(RewardsCardNumberPadText))
            End Set
        End Property

        Public Property GenericErrorTitle As String
            Get
                Return _GenericErrorTitle
            End Get
            Set(value As String)
                If String.Equals(_GenericErrorTitle, value) Then
                    Return
                End If
                _GenericErrorTitle = value
                OnPropertyChanged(NameOf(GenericErrorTitle))
            End Set
        End Property

        Public Property GenericErrorDescription As String
            Get
                Return _GenericErrorDescription
            End Get
            Set(value As String)
                If String.Equals(_GenericErrorDescription, value) Then
                    Return
                End If
                _GenericErrorDescription = value
                OnPropertyChanged(NameOf(GenericErrorDescription))
            End Set
        End Property

        ''' <summary>
        ''' GenericErrorTitle, GenericErrorDescription and GenericErrorVisible each raise their own
        ''' notification in assignment order. A handler reacting to GenericErrorVisible sees
        ''' whatever title and description were stored before it was set.
        ''' </summary>
        Public Property GenericErrorVisible As Boolean
            Get
                Return _GenericErrorVisible
            End Get
            Set(value As Boolean)
                If _GenericErrorVisible = value Then
                    Return
                End If
                _GenericErrorVisible = value
                OnPropertyChanged(NameOf(GenericErrorVisible))
            End Set
        End Property

        ''' <summary>
        ''' Any Integer is accepted, with no range check. A caller reading the property gets back
        ''' exactly the last stored value, and assigning 2 twice raises a notification only once.
        ''' </summary>
        Public Property DiscountOneTimeMethod As Integer
            Get
                Return _DiscountOneTimeMethod
            End Get
            Set(value As Integer)
                If _DiscountOneTimeMethod = value Then
                    Return
                End If
                _DiscountOneTimeMethod = value
                OnPropertyChanged(NameOf(DiscountOneTimeMethod))
            End Set
        End Property

        ''' <summary>
        ''' No other setter here reads IsRefund, so changing it raises only its own notification and
        ''' changes no other state.
        ''' </summary>
        Public Property IsRefund As Boolean
            Get
                Return _IsRefund
            End Get
            Set(value As Boolean)
                If _IsRefund = value Then
                    Return
                End If
                _IsRefund = value
                OnPropertyChanged(NameOf(IsRefund))
            End Set
        End Property


    End Class
End Namespace
