' Loads orders from HttpClient.RecallList according to three 0/1 toggles (mine or everyone's, open
' or all, sort direction) and a stored order type filter. It then formats each order's card with
' FormatOrders, and narrows the result by the search text into OrdersListFiltered, which the view
' binds to. ordersList keeps the loaded orders unfiltered, and every search and lookup reads it.
' ActiveOrderId is the one selection that every action reads. The show methods call HidePanels
' before opening their own panel. Actions that change an order on the server call GetOrders
' afterwards, which clears the selection and reloads.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.OrderEntry
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

''' <summary>
''' The orders list of the tablet: the open (or all) orders of the user (or of everyone), filtered
''' by order type and name, and the actions on the selected order: recall, settle by card or server
''' bank, split, combine, transfer, print and void.
''' </summary>
Partial Public Class OrdersListViewModel : Inherits BaseViewModel

    ''' <summary>
    ''' The orders as last loaded, before the search text is applied. GetOrders and LookupOrder
    ''' replace it, and the bar tab and web order filters narrow it. FilterOrders, SelectedOrder and
    ''' TableStatusUpdated all look orders up here, not in OrdersListFiltered.
    ''' </summary>
    Private ordersList As List(Of OrderRecallList)
    ''' <summary>
    ''' Passed to RecallList and used for the header caption, where 0 means no type filter. Only
    ''' GetOrdersCommandCalled sets it, so it stays in force across the reloads done by the toggle,
    ''' refresh, transfer and void paths.
    ''' </summary>
    Private orderTypeFilterId As Integer

    ''' <summary>
    ''' Each backing field pairs with a property below whose setter returns early on an equal value,
    ''' so PropertyChanged fires only on a real change.
    ''' </summary>
    Private _ActiveOrderId As Integer
    Private _OrdersListFiltered As ObservableCollection(Of OrderRecallList)
    Private _FilterMobile As String
    Private _MyOrdersCommandIndex As Integer
    Private _OrdersOpenAllCommandIndex As Integer
    Private _SortOrderButtonIndex As Integer
    Private _MyOrdersButtonText As String
    Private _OrdersOpenAllButtonText As String
    Private _ControlHeaderOrderCountCaption As String
    Private _ControlHeaderCaption As String
    Private _StatusMessageVisible As Boolean
    Private _StatusMessageText As String
    Private _StatusMessageTextLine2 As String
    Private _ServerBankVisible As Boolean
    Private _SplitVisible As Boolean
    Private _CombineVisible As Boolean
    Private _VoidConfirmationVisible As Boolean
    Private _VoidMessageText As String
    Private _VoidButtonEnabled As Boolean
    Private _SelectedVoidReasonId As Integer
    Private _ReturnToInventoryButtonState As Integer
    Private _TransferConfirmationVisible As Boolean
    Private _TransferMessageText As String
    Private _TransferUserList As List(Of TransferOrderInfo)
    Private _PrintConfirmationVisible As Boolean
    Private _PrintReceiptEnabled As Boolean
    Private _PrintPrepEnabled As Boolean
    Private _PrintSignatureSlipEnabled As Boolean
    Private _PrintExternalTriggerButtonVisible As Boolean
    Private _NumberPadText As String

#Region "Commands"
    ''' <summary>
    ''' All are created in the constructor. Those built as RelayCommand(Of Object) take the view's
    ''' CommandParameter and convert it with CInt or CStr before calling the method.
    ''' </summary>
    Public Property MyOrdersCommand As ICommand
    Public Property OrdersOpenAllCommand As ICommand
    Public Property OrderTypesRefreshCommand As ICommand
    Public Property SortOrderCommand As ICommand
    Public Property OrderLookupCommand As ICommand
    Public Property RefreshListCommand As ICommand
    Public Property ShowOrderActionsCommand As ICommand
    Public Property OrderSelectedCommand As ICommand
    Public Property OrdersListServerBankCommand As ICommand
    Public Property SplitCommand As ICommand
    Public Property CombineCommand As ICommand
    Public Property TransferCommandTablet As ICommand
    Public Property TransferCommand As ICommand
    Public Property TransferCancelCommand As ICommand
    Public Property VoidReasonCommand As ICommand
    Public Property ReturnToInventoryCommand As ICommand
    Public Property VoidOrderCommand As ICommand
    Public Property VoidCancelCommand As ICommand
    Public Property PrintReceiptCommand As ICommand
    Public Property PrintPrepCommand As ICommand
    Public Property PrintSignatureSlipCommand As ICommand
    Public Property PrintReceiptExternalTriggerCommand As ICommand
    Public Property HidePrintConfirmationCommand As ICommand
    Public Property HideStatusMessageCommand As ICommand
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The order the actions apply to; 0 when none is selected.
    ''' </summary>
    Public Property ActiveOrderId As Integer
        Get
            Return _ActiveOrderId
        End Get
        Set(value As Integer)
            ' Assigning the id that is already selected raises no change notice.
            If _ActiveOrderId = value Then Return
            _ActiveOrderId = value
            OnPropertyChanged(NameOf(ActiveOrderId))
        End Set
    End Property

    Public Property OrdersListFiltered As ObservableCollection(Of OrderRecallList)
        Get
            Return _OrdersListFiltered
        End Get
        Set(value As ObservableCollection(Of OrderRecallList))
            ' ObservableCollection does not override Equals, so this compares references.
            ' FilterOrders always builds a new collection, so each filtering pass notifies the
            ' view.
            If Object.Equals(_OrdersListFiltered, value) Then Return
            _OrdersListFiltered = value
            OnPropertyChanged(NameOf(OrdersListFiltered))
        End Set
    End Property

    ''' <summary>
    ''' The search text; every change filters the loaded list again.
    ''' </summary>
    Public Property FilterMobile As String
        Get
            Return _FilterMobile
        End Get
        Set(value As String)
            ' The comparison is ordinal and case-sensitive, so changing "Ab" to "ab" still
            ' refilters, even though FilterOrders lowercases both texts.
            If String.Equals(_FilterMobile, value, StringComparison.Ordinal) Then Return
            _FilterMobile = value
            OnPropertyChanged(NameOf(FilterMobile))
            ' Filtering happens on every keystroke against ordersList, with no server call. In the
            ' constructor the field starts as Nothing, so assigning String.Empty gets past the
            ' equality check. That runs FilterOrders once and yields an empty list with a count of
            ' 0.
            FilterOrders()
        End Set
    End Property

    ''' <summary>
    ''' 0 shows the user's own orders, 1 the orders of every user.
    ''' </summary>
    Public Property MyOrdersCommandIndex As Integer
        Get
            Return _MyOrdersCommandIndex
        End Get
        Set(value As Integer)
            ' Passed as the fourth argument of RecallList. GetOrders forces it back to 0 for a
            ' user without AllowCrossEdit.
            If _MyOrdersCommandIndex = value Then Return
            _MyOrdersCommandIndex = value
            OnPropertyChanged(NameOf(MyOrdersCommandIndex))
        End Set
    End Property

    ''' <summary>
    ''' 0 shows the open orders, 1 the settled ones too.
    ''' </summary>
    Public Property OrdersOpenAllCommandIndex As Integer
        Get
            Return _OrdersOpenAllCommandIndex
        End Get
        Set(value As Integer)
            ' Passed as the second argument of RecallList.
            If _OrdersOpenAllCommandIndex = value Then Return
            _OrdersOpenAllCommandIndex = value
            OnPropertyChanged(NameOf(OrdersOpenAllCommandIndex))
        End Set
    End Property

    ''' <summary>
    ''' 0 lists the oldest order (lowest number) first, 1 the newest first.
    ''' </summary>
    Public Property SortOrderButtonIndex As Integer
        Get
            Return _SortOrderButtonIndex
        End Get
        Set(value As Integer)
            ' GetOrders sends the Boolean SortOrderButtonIndex = 0 to RecallList, not the index
            ' itself.
            If _SortOrderButtonIndex = value Then Return
            _SortOrderButtonIndex = value
            OnPropertyChanged(NameOf(SortOrderButtonIndex))
        End Set
    End Property

    ''' <summary>
    ''' Set by GetOrders after each load: TT_MYORDERS when MyOrdersCommandIndex is 0, TT_ORDERS
    ''' otherwise.
    ''' </summary>
    Public Property MyOrdersButtonText As String
        Get
            Return _MyOrdersButtonText
        End Get
        Set(value As String)
            If String.Equals(_MyOrdersButtonText, value, StringComparison.Ordinal) Then Return
            _MyOrdersButtonText = value
            OnPropertyChanged(NameOf(MyOrdersButtonText))
        End Set
    End Property

    ''' <summary>
    ''' Set by GetOrders: TT_OPENORDERS when OrdersOpenAllCommandIndex is 0, TT_ORDERS otherwise.
    ''' </summary>
    Public Property OrdersOpenAllButtonText As String
        Get
            Return _OrdersOpenAllButtonText
        End Get
        Set(value As String)
            If String.Equals(_OrdersOpenAllButtonText, value, StringComparison.Ordinal) Then Return
            _OrdersOpenAllButtonText = value
            OnPropertyChanged(NameOf(OrdersOpenAllButtonText))
        End Set
    End Property

    ''' <summary>
    ''' Built by FilterOrders from the filtered count, for example 7 visible orders give "7 "
    ''' followed by TT_ORDERS.
    ''' </summary>
    Public Property ControlHeaderOrderCountCaption As String
        Get
            Return _ControlHeaderOrderCountCaption
        End Get
        Set(value As String)
            If String.Equals(_ControlHeaderOrderCountCaption, value, StringComparison.Ordinal) Then Return
            _ControlHeaderOrderCountCaption = value
            OnPropertyChanged(NameOf(ControlHeaderOrderCountCaption))
        End Set
    End Property

    ''' <summary>
    ''' The name of the filtered order type, or empty when orderTypeFilterId is 0.
    ''' </summary>
    Public Property ControlHeaderCaption As String
        Get
            Return _ControlHeaderCaption
        End Get
        Set(value As String)
            If String.Equals(_ControlHeaderCaption, value, StringComparison.Ordinal) Then Return
            _ControlHeaderCaption = value
            OnPropertyChanged(NameOf(ControlHeaderCaption))
        End Set
    End Property

    ''' <summary>
    ''' ShowStatusMessage turns this on; HidePanels and HideStatusMessageCommand turn it off.
    ''' </summary>
    Public Property StatusMessageVisible As Boolean
        Get
            Return _StatusMessageVisible
        End Get
        Set(value As Boolean)
            If _StatusMessageVisible = value Then Return
            _StatusMessageVisible = value
            OnPropertyChanged(NameOf(StatusMessageVisible))
        End Set
    End Property

    Public Property StatusMessageText As String
        Get
            Return _StatusMessageText
        End Get
        Set(value As String)
            If String.Equals(_StatusMessageText, value, StringComparison.Ordinal) Then Return
            _StatusMessageText = value
            OnPropertyChanged(NameOf(StatusMessageText))
        End Set
    End Property

    Public Property StatusMessageTextLine2 As String
        Get
            Return _StatusMessageTextLine2
        End Get
        Set(value As String)
            If String.Equals(_StatusMessageTextLine2, value, StringComparison.Ordinal) Then Return
            _StatusMessageTextLine2 = value
            OnPropertyChanged(NameOf(StatusMessageTextLine2))
        End Set
    End Property

    ''' <summary>
    ''' This and the split and combine flags are copied from the selected order's card by
    ''' ShowOrderActions. FormatOrders computes the per-order values.
    ''' </summary>
    Public Property ServerBankVisible As Boolean
        Get
            Return _ServerBankVisible
        End Get
        Set(value As Boolean)
            If _ServerBankVisible = value Then Return
            _ServerBankVisible = value
            OnPropertyChanged(NameOf(ServerBankVisible))
        End Set
    End Property

    Public Property SplitVisible As Boolean
        Get
            Return _SplitVisible
        End Get
        Set(value As Boolean)
            If _SplitVisible = value Then Return
            _SplitVisible = value
            OnPropertyChanged(NameOf(SplitVisible))
        End Set
    End Property

    Public Property CombineVisible As Boolean
        Get
            Return _CombineVisible
        End Get
        Set(value As Boolean)
            If _CombineVisible = value Then Return
            _CombineVisible = value
            OnPropertyChanged(NameOf(CombineVisible))
        End Set
    End Property

    ''' <summary>
    ''' Opened only by VoidShowConfirmation, after it checks that the order has no transactions.
    ''' </summary>
    Public Property VoidConfirmationVisible As Boolean
        Get
            Return _VoidConfirmationVisible
        End Get
        Set(value As Boolean)
            If _VoidConfirmationVisible = value Then Return
            _VoidConfirmationVisible = value
            OnPropertyChanged(NameOf(VoidConfirmationVisible))
        End Set
    End Property

    Public Property VoidMessageText As String
        Get
            Return _VoidMessageText
        End Get
        Set(value As String)
            If String.Equals(_VoidMessageText, value, StringComparison.Ordinal) Then Return
            _VoidMessageText = value
            OnPropertyChanged(NameOf(VoidMessageText))
        End Set
    End Property

    ''' <summary>
    ''' True once a void reason is chosen.
    ''' </summary>
    Public Property VoidButtonEnabled As Boolean
        Get
            Return _VoidButtonEnabled
        End Get
        Set(value As Boolean)
            If _VoidButtonEnabled = value Then Return
            _VoidButtonEnabled = value
            OnPropertyChanged(NameOf(VoidButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' 0 means no reason is chosen. VoidShowConfirmation resets it to 0 each time, and VoidOrder
    ''' refuses to run while it is 0.
    ''' </summary>
    Public Property SelectedVoidReasonId As Integer
        Get
            Return _SelectedVoidReasonId
        End Get
        Set(value As Integer)
            If _SelectedVoidReasonId = value Then Return
            _SelectedVoidReasonId = value
            OnPropertyChanged(NameOf(SelectedVoidReasonId))
        End Set
    End Property

    ''' <summary>
    ''' 1 keeps the items out of stock (No), 2 returns them to inventory (Yes).
    ''' </summary>
    Public Property ReturnToInventoryButtonState As Integer
        Get
            ' VoidShowConfirmation resets it to 1, and VoidOrder returns stock only when it is 2.
            ' Values come from the CommandParameter of ReturnToInventoryCommand.
            Return _ReturnToInventoryButtonState
        End Get
        Set(value As Integer)
            If _ReturnToInventoryButtonState = value Then Return
            _ReturnToInventoryButtonState = value
            OnPropertyChanged(NameOf(ReturnToInventoryButtonState))
        End Set
    End Property

    Public Property TransferConfirmationVisible As Boolean
        Get
            Return _TransferConfirmationVisible
        End Get
        Set(value As Boolean)
            If _TransferConfirmationVisible = value Then Return
            _TransferConfirmationVisible = value
            OnPropertyChanged(NameOf(TransferConfirmationVisible))
        End Set
    End Property

    Public Property TransferMessageText As String
        Get
            Return _TransferMessageText
        End Get
        Set(value As String)
            If String.Equals(_TransferMessageText, value, StringComparison.Ordinal) Then Return
            _TransferMessageText = value
            OnPropertyChanged(NameOf(TransferMessageText))
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt by ServerTransferTabletShowConfirmation for each transfer. The picked entry's user
    ''' id comes back as the parameter of TransferCommand.
    ''' </summary>
    Public Property TransferUserList As List(Of TransferOrderInfo)
        Get
            Return _TransferUserList
        End Get
        Set(value As List(Of TransferOrderInfo))
            If Object.Equals(_TransferUserList, value) Then Return
            _TransferUserList = value
            OnPropertyChanged(NameOf(TransferUserList))
        End Set
    End Property

    ''' <summary>
    ''' Opened by PrintShowConfirmation. The three flags below decide which print buttons it offers.
    ''' </summary>
    Public Property PrintConfirmationVisible As Boolean
        Get
            Return _PrintConfirmationVisible
        End Get
        Set(value As Boolean)
            If _PrintConfirmationVisible = value Then Return
            _PrintConfirmationVisible = value
            OnPropertyChanged(NameOf(PrintConfirmationVisible))
        End Set
    End Property

    Public Property PrintReceiptEnabled As Boolean
        Get
            Return _PrintReceiptEnabled
        End Get
        Set(value As Boolean)
            If _PrintReceiptEnabled = value Then Return
            _PrintReceiptEnabled = value
            OnPropertyChanged(NameOf(PrintReceiptEnabled))
        End Set
    End Property

    Public Property PrintPrepEnabled As Boolean
        Get
            Return _PrintPrepEnabled
        End Get
        Set(value As Boolean)
            If _PrintPrepEnabled = value Then Return
            _PrintPrepEnabled = value
            OnPropertyChanged(NameOf(PrintPrepEnabled))
        End Set
    End Property

    Public Property PrintSignatureSlipEnabled As Boolean
        Get
            Return _PrintSignatureSlipEnabled
        End Get
        Set(value As Boolean)
            If _PrintSignatureSlipEnabled = value Then Return
            _PrintSignatureSlipEnabled = value
            OnPropertyChanged(NameOf(PrintSignatureSlipEnabled))
        End Set
    End Property

    ''' <summary>
    ''' Shown only when StartupParameters.IsTabletPos is false. The button runs PrintReceipt with
    ''' externalTrigger True.
    ''' </summary>
    Public Property PrintExternalTriggerButtonVisible As Boolean
        Get
            Return _PrintExternalTriggerButtonVisible
        End Get
        Set(value As Boolean)
            If _PrintExternalTriggerButtonVisible = value Then Return
            _PrintExternalTriggerButtonVisible = value
            OnPropertyChanged(NameOf(PrintExternalTriggerButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' The order number typed on the number pad of the desktop seating chart.
    ''' </summary>
    Public Property NumberPadText As String
        Get
            ' NumberPadButtonClicked reads and clears this on Enter.
            Return _NumberPadText
        End Get
        Set(value As String)
            If String.Equals(_NumberPadText, value, StringComparison.Ordinal) Then Return
            _NumberPadText = value
            OnPropertyChanged(NameOf(NumberPadText))
        End Set
    End Property

#End Region

    ''' <summary>
    ''' No orders are loaded here. The list stays empty until a GetOrdersMessage, GetOrdersCommand
    ''' or one of the refresh commands runs GetOrders.
    ''' </summary>
    Public Sub New()
        Try
            ' Created before FilterMobile is assigned below. That assignment runs FilterOrders,
            ' which would otherwise return early on a Nothing list and leave no count caption.
            ordersList = New List(Of OrderRecallList)
            OrdersListFiltered = New ObservableCollection(Of OrderRecallList)
            TransferUserList = New List(Of TransferOrderInfo)
            FilterMobile = String.Empty

            ' Sent after an order is settled or the day is closed, and by the order type tiles.
            WeakReferenceMessenger.Default.Register(Of GetOrdersMessage)(Me, Async Sub(r, x) Await GetOrdersCommandCalled(x.OrderTypeId))
            ' The order number typed in the lookup prompt.
            WeakReferenceMessenger.Default.Register(Of OrderLookup)(Me, Async Sub(r, x) Await LookupOrder(x.OrderId))

            ' Each toggle flips between 0 and 1 and reloads. For a user without AllowCrossEdit,
            ' tapping this sets 1, and GetOrders then forces it back to 0, so the list stays on
            ' his own orders.
            MyOrdersCommand = New RelayCommand(Async Sub()
                                                   MyOrdersCommandIndex = If(MyOrdersCommandIndex = 0, 1, 0)
                                                   Await GetOrders()
                                               End Sub)
            OrdersOpenAllCommand = New RelayCommand(Async Sub()
                                                        OrdersOpenAllCommandIndex = If(OrdersOpenAllCommandIndex = 0, 1, 0)
                                                        Await GetOrders()
                                                    End Sub)
            SortOrderCommand = New RelayCommand(Async Sub()
                                                    SortOrderButtonIndex = If(SortOrderButtonIndex = 0, 1, 0)
                                                    Await GetOrders()
                                                End Sub)
            ' Both of these reload with the current toggles and the stored order type filter,
            ' without changing either.
            OrderTypesRefreshCommand = New RelayCommand(Async Sub() Await GetOrders())
            RefreshListCommand = New RelayCommand(Async Sub() Await GetOrders())
            ' Only asks the view for the prompt. The typed number returns as an OrderLookup
            ' message, handled by LookupOrder.
            OrderLookupCommand = New RelayCommand(Sub() WeakReferenceMessenger.Default.Send(New OrderLookupPrompt))
            ' The parameter is the tapped order's id, which becomes the selection.
            ShowOrderActionsCommand = New RelayCommand(Of Object)(Sub(x) ShowOrderActions(CInt(x)))
            ' The parameter is the action word, such as "recall" or "void", matched in
            ' OrderSelected.
            OrderSelectedCommand = New RelayCommand(Of Object)(Async Sub(x) Await OrderSelected(CStr(x)))
            ' This acts on the id passed in, not on ActiveOrderId.
            OrdersListServerBankCommand = New RelayCommand(Of Object)(Async Sub(x) Await ServerBank(CInt(x)))
            SplitCommand = New RelayCommand(Sub() SplitClicked())
            CombineCommand = New RelayCommand(Sub() CombineClicked())
            TransferCommandTablet = New RelayCommand(Async Sub() Await ServerTransferTabletShowConfirmation())
            ' The parameter is the user id of the entry picked from TransferUserList.
            TransferCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransferOrder(CInt(x)))
            TransferCancelCommand = New RelayCommand(Sub() TransferConfirmationVisible = False)
            ' Picking a reason enables the void button. VoidOrder still checks the id itself.
            VoidReasonCommand = New RelayCommand(Of Object)(Sub(x)
                                                                SelectedVoidReasonId = CInt(x)
                                                                VoidButtonEnabled = True
                                                            End Sub)
            ' The parameter should be 1 or 2, the two states VoidOrder distinguishes.
            ReturnToInventoryCommand = New RelayCommand(Of Object)(Sub(x) ReturnToInventoryButtonState = CInt(x))
            VoidOrderCommand = New RelayCommand(Async Sub() Await VoidOrder())
            VoidCancelCommand = New RelayCommand(Sub() VoidConfirmationVisible = False)
            PrintReceiptCommand = New RelayCommand(Async Sub() Await PrintReceipt(False))
            PrintReceiptExternalTriggerCommand = New RelayCommand(Async Sub() Await PrintReceipt(True))
            PrintPrepCommand = New RelayCommand(Async Sub() Await PrintPrep())
            PrintSignatureSlipCommand = New RelayCommand(Async Sub() Await PrintSignatureSlip())
            HidePrintConfirmationCommand = New RelayCommand(Sub() PrintConfirmationVisible = False)
            HideStatusMessageCommand = New RelayCommand(Sub() StatusMessageVisible = False)
            ' Declared in the Desktop region; its parameter is the order type id, 0 for all types.
            GetOrdersCommand = New RelayCommand(Of Object)(Async Sub(x) Await GetOrdersCommandCalled(CInt(x)))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#Region "Orders"

    ''' <summary>
    ''' Loads the orders for the current filters from the data service and shows them. The
    ''' selection and every open panel are cleared.
    ''' </summary>
    Public Async Function GetOrders() As Task
        Try
            ' The selection is cleared before the fetch because the reloaded list may no longer
            ' hold the old order. An open panel would otherwise act on an order that is no longer
            ' listed.
            HidePanels()
            ActiveOrderId = 0
            Dim allowCrossEdit As Boolean = CurrentUser.CurrentPermission.AllowCrossEdit
            ' A user who may not edit other users' orders sees only his own.
            If Not allowCrossEdit Then MyOrdersCommandIndex = 0
            ' Positions match LookupOrder's call, which passes the order number first and 1 in the
            ' open/all and mine/all positions. Here the first argument is 0, and the current
            ' toggles and type filter fill the rest.
            Dim orders = Await HttpClient.RecallList(0, OrdersOpenAllCommandIndex, 0, MyOrdersCommandIndex, allowCrossEdit, CurrentUser.UserId,
                                                     orderTypeFilterId, SortOrderButtonIndex = 0, CurrentUser.CurrentPermission.DisplaySettledOrders,
                                                     False, VatTax, False)
            ' A Nothing result becomes an empty list. Formatting and filtering then run normally
            ' and the caption shows a count of 0.
            ordersList = If(orders Is Nothing, New List(Of OrderRecallList), orders.ToList)
            FormatOrders(ordersList)
            MyOrdersButtonText = If(MyOrdersCommandIndex = 0, TT_MYORDERS, TT_ORDERS)
            OrdersOpenAllButtonText = If(OrdersOpenAllCommandIndex = 0, TT_OPENORDERS, TT_ORDERS)
            ' An order type id not found in Dataservice.OrderTypes gives Nothing from
            ' FirstOrDefault, and that becomes the caption.
            ControlHeaderCaption = If(orderTypeFilterId = 0, String.Empty,
                                      (From x In Dataservice.OrderTypes Where x.OrderTypeId = orderTypeFilterId Select x.OrderType1).FirstOrDefault)
            ' The current search text is applied again to the fresh list, so a search survives
            ' every reload.
            FilterOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shows the orders of one order type; 0 shows every type.
    ''' </summary>
    Public Async Function GetOrdersCommandCalled(orderTypeId As Integer) As Task
        Try
            ' Stored before GetOrders because GetOrders reads the field. It stays in force for
            ' later reloads until the next call here.
            orderTypeFilterId = orderTypeId
            Await GetOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shows the loaded orders whose number, name, server or keywords hold the search text.
    ''' </summary>
    Private Sub FilterOrders()
        Try
            ' Guards the constructor path, where the FilterMobile setter can call this before any
            ' load.
            If ordersList Is Nothing Then Return
            ' A Nothing search is treated as empty, then trimmed and lowercased. For example " Smi
            ' " becomes "smi".
            Dim filter As String = If(FilterMobile, String.Empty).Trim.ToLower
            ' The order number matches as a substring of its digits, so "12" matches orders 12,
            ' 112 and 1203. Names and keywords are lowercased before the test. Keywords, filled by
            ' FormatOrders, hold the order type, customer name and phone, and notes. An empty
            ' filter keeps every order.
            Dim filtered = ordersList.Where(Function(x) filter = String.Empty OrElse
                                                x.OrderId.ToString.Contains(filter) OrElse
                                                If(x.CustomerName, String.Empty).ToLower.Contains(filter) OrElse
                                                If(x.ServerName, String.Empty).ToLower.Contains(filter) OrElse
                                                If(x.Keywords, String.Empty).ToLower.Contains(filter))
            ' A new collection is built each time, so the view rebinds, and OrderRecallList
            ' objects are shared with ordersList.
            OrdersListFiltered = New ObservableCollection(Of OrderRecallList)(filtered)
            ControlHeaderOrderCountCaption = OrdersListFiltered.Count & " " & TT_ORDERS
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up an order by the number typed in the prompt and selects it, also when it is not in
    ''' the list shown.
    ''' </summary>
    Private Async Function LookupOrder(orderIdText As String) As Task
        Try
            Dim orderId As Integer
            ' Text that is not a number, and any number up to 0, returns silently with no message.
            ' For example "abc" and "0" both do nothing.
            If Not Integer.TryParse(orderIdText, orderId) OrElse orderId <= 0 Then Return
            ' Asks for this one order with 1 in the open/all and mine/all positions and no type
            ' filter. The order is therefore found even when the current toggles would hide it.
            Dim orders = Await HttpClient.RecallList(orderId, 1, 0, 1, CurrentUser.CurrentPermission.AllowCrossEdit, CurrentUser.UserId,
                                                     0, True, True, False, VatTax, False)
            If orders Is Nothing OrElse Not orders.Any Then
                ' The typed text is shown as the second line, so the user sees which number was
                ' not found.
                ShowStatusMessage(TT_SEARCHBYORDERNUMBER, orderIdText)
                Return
            End If
            ' The list now holds only the lookup result. The toggles are unchanged, so the next
            ' reload brings back the usual list.
            ordersList = orders.ToList
            FormatOrders(ordersList)
            ' Clears an old search that could hide the found order. The setter filters only when
            ' the text changes, so the explicit call below covers a search that was already empty.
            FilterMobile = String.Empty
            FilterOrders()
            ' Selected after ordersList holds the order, so SelectedOrder finds it and its buttons
            ' show.
            ShowOrderActions(orderId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Selects the order tapped in the list and shows the buttons that apply to it.
    ''' </summary>
    Private Sub ShowOrderActions(orderId As Integer)
        Try
            ' Closes any void, transfer or print panel opened for the previous selection before
            ' switching.
            HidePanels()
            ActiveOrderId = orderId
            Dim order = SelectedOrder()
            ' An id not found in ordersList leaves all three buttons hidden.
            ServerBankVisible = order IsNot Nothing AndAlso order.ServerBankVisible
            SplitVisible = order IsNot Nothing AndAlso order.SplitVisible
            CombineVisible = order IsNot Nothing AndAlso order.CombineVisible
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Function SelectedOrder() As OrderRecallList
        ' Returns Nothing when nothing is loaded or no loaded order has the selected id.
        Return ordersList?.FirstOrDefault(Function(x) x.OrderId = ActiveOrderId)
    End Function

    ''' <summary>
    ''' The show methods call this first, so a panel for another action does not stay open beside
    ''' theirs.
    ''' </summary>
    Private Sub HidePanels()
        VoidConfirmationVisible = False
        TransferConfirmationVisible = False
        PrintConfirmationVisible = False
        StatusMessageVisible = False
    End Sub

    ''' <summary>
    ''' Does not hide other panels itself; callers that need that call HidePanels first.
    ''' </summary>
    Private Sub ShowStatusMessage(line1 As String, line2 As String)
        StatusMessageText = line1
        StatusMessageTextLine2 = line2
        StatusMessageVisible = True
    End Sub

#End Region

#Region "Order Actions"

    ''' <summary>
    ''' The buttons beside the list: recall, settlecredit, print and void act on the selected order.
    ''' </summary>
    Private Async Function OrderSelected(action As String) As Task
        Try
            ' With no selection, every action word does nothing.
            If ActiveOrderId = 0 Then Return
            ' Matching is case-insensitive; an unknown word falls through and does nothing.
            Select Case action.ToLower
                Case "recall"
                    WeakReferenceMessenger.Default.Send(New RecallOrderMessage With {.OrderId = ActiveOrderId})
                Case "settlecredit"
                    ' The credit card page is loaded with the order before the page is pushed, so
                    ' it opens on this order.
                    Await ServiceReferences.CreditCardsRef.LoadOrder(ActiveOrderId, CurrentUser.UserId, CurrentUser.CashDrawerAssignment,
                                                                     False, 0, False, False, False, False)
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CreditCardsPage})
                Case "print"
                    Await PrintShowConfirmation()
                Case "void"
                    ' Passes the current selection, which VoidShowConfirmation sets again and then
                    ' checks for transactions.
                    Await VoidShowConfirmation(ActiveOrderId)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Settles the order to the server's bank: the order is opened in order entry and its cash
    ''' bank settle page is shown.
    ''' </summary>
    Private Async Function ServerBank(orderId As Integer) As Task
        Try
            ' An id of 0 is ignored.
            If orderId = 0 Then Return
            Dim orderEntry = ServiceReferences.OrderEntryRef
            ' The order must be started in order entry before the guest check button runs, so that
            ' the button acts on this order.
            Await orderEntry.StartOrder(New StartOrderArgs With {.OrderId = orderId}, True)
            Await orderEntry.GuestCheckButtonClicked("SERVERBANKTABLET")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens the split methods for the selected order.
    ''' </summary>
    Public Sub SplitClicked()
        Try
            ' Sends nothing when no order is selected; the split screen gets the id through the
            ' message.
            If ActiveOrderId = 0 Then Return
            WeakReferenceMessenger.Default.Send(New XamarinSplitMethodsMessage With {.OrderId = ActiveOrderId})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the combine screen with the selected order as the one the others join.
    ''' </summary>
    Public Sub CombineClicked()
        Try
            ' Sends nothing when no order is selected.
            If ActiveOrderId = 0 Then Return
            WeakReferenceMessenger.Default.Send(New XamarinCombineOrderMessage With {.OrderId = ActiveOrderId})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Transfer"

    ''' <summary>
    ''' Shows the users the selected order can be transferred to: every user but its own server.
    ''' </summary>
    Public Async Function ServerTransferTabletShowConfirmation() As Task
        Try
            ' Nothing is shown without a selection.
            If ActiveOrderId = 0 Then Return
            Dim order = SelectedOrder()
            ' The server comes from the loaded card when there is one. An order selected by number
            ' that is not in the list is fetched from the server instead. If both fail, the id
            ' stays 0 and no user is left out.
            Dim orderUserId As Integer = If(order Is Nothing, 0, order.UserId)
            If order Is Nothing Then
                Dim ticket = Await HttpClient.GetOrder(ActiveOrderId)
                If ticket IsNot Nothing Then orderUserId = ticket.UserId
            End If
            ' Every user but the order's current server, sorted by first name, each marked as a
            ' server transfer.
            TransferUserList = (From u In Dataservice.Users
                                Where u.UserId <> orderUserId
                                Order By u.FirstName
                                Select New TransferOrderInfo With {.TransferUserId = u.UserId,
                                                                   .TransferUserName = u.FirstName,
                                                                   .TransferType = TransferOrderInfo.TransferOrderType.ServerTransfer}).ToList
            TransferMessageText = TT_SELECTTHESERVERTOTRANSFERTHEORDER & " " & ActiveOrderId
            ' Panels are hidden only after the list is built, so an error above leaves the current
            ' panel as it was.
            HidePanels()
            TransferConfirmationVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The desktop seating chart's form: selects the order, then shows the same choice.
    ''' </summary>
    Public Async Function ServerTransferShowConfirmation(orderId As Integer) As Task
        ' The selection is set first because the tablet method reads ActiveOrderId, not a
        ' parameter.
        ActiveOrderId = orderId
        Await ServerTransferTabletShowConfirmation()
    End Function

    ''' <summary>
    ''' Gives the selected order to the user picked, then reloads the list.
    ''' </summary>
    Private Async Function TransferOrder(userId As Integer) As Task
        Try
            ' Needs both a selected order and a picked user; a 0 in either does nothing.
            If ActiveOrderId = 0 OrElse userId = 0 Then Return
            ' Copied because GetOrders below resets ActiveOrderId to 0, and the status message
            ' still needs the number.
            Dim orderId As Integer = ActiveOrderId
            ' Parameterized update of the order's owner. The user action is logged only after it
            ' completes.
            Await Dataservice.SqlExecute("Update Tickets Set UserId = @userId Where TicketId = @orderId", New With {.userId = userId, .orderId = orderId})
            Await HttpClient.LogUserAction(CurrentUser.UserId, orderId, Enums.eUserAction.TransferOrder, PosExtensions.Utilities.MiscUtilities.GetPosStationId())
            TransferConfirmationVisible = False
            Await GetOrders()
            ' Shown after the reload because GetOrders calls HidePanels, which would hide a
            ' message shown earlier.
            ShowStatusMessage(TT_ORDERTRANSFERRED, orderId.ToString)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Void"

    ''' <summary>
    ''' Asks for the void reason. An order with payments on it can't be voided here: the
    ''' transactions have to be voided at settle first.
    ''' </summary>
    Public Async Function VoidShowConfirmation(orderId As Integer) As Task
        Try
            ' The order is selected even when the check below refuses the void, so the order stays
            ' the selection.
            ActiveOrderId = orderId
            HidePanels()
            ' An order with transactions gets a status message instead of the reason panel.
            If Await HttpClient.TicketHasTransactions(orderId) Then
                ShowStatusMessage(TT_ORDERHASTRANSACTIONS, TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST)
                Return
            End If
            ' Reset on every opening so a reason or stock choice from an earlier void does not
            ' carry over. Stock defaults to 1, not returned.
            SelectedVoidReasonId = 0
            VoidButtonEnabled = False
            ReturnToInventoryButtonState = 1
            VoidMessageText = TT_SELECTTHEVOIDREASON & " - " & TT_ORDER & " " & orderId
            VoidConfirmationVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Voids the selected order with the chosen reason, returns its items to stock when asked,
    ''' prints the voided receipt and reloads the list.
    ''' </summary>
    Private Async Function VoidOrder() As Task
        Try
            ' Requires both a selected order and a chosen reason.
            If ActiveOrderId = 0 OrElse SelectedVoidReasonId = 0 Then Return
            ' Copied because GetOrders at the end resets ActiveOrderId to 0.
            Dim orderId As Integer = ActiveOrderId
            ' When the void fails, the method stops here: no reason is saved, no stock is
            ' returned, nothing is printed, and the panel stays open.
            If Not Await HttpClient.VoidOrder(orderId, CurrentUser.UserId) Then Return
            ' The reason is stored only after the void succeeded.
            Await Dataservice.SqlExecute("Update Tickets Set VoidReasonId = @voidReasonId Where TicketId = @orderId", New With {.voidReasonId = SelectedVoidReasonId, .orderId = orderId})
            ' Items go back to inventory only when the Yes state, 2, was chosen.
            If ReturnToInventoryButtonState = 2 Then Await HttpClient.ReturnToInventory(orderId)
            Await HttpClient.LogUserAction(CurrentUser.UserId, orderId, Enums.eUserAction.VoidOrder, PosExtensions.Utilities.MiscUtilities.GetPosStationId())
            ' Passes True in the position PrintReceipt uses for its externalTrigger flag.
            Await PrintCustomerReceipt(orderId, False, False, False, False, False, "", True)
            VoidConfirmationVisible = False
            Await GetOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The desktop seating chart's number pad: 100 is Enter and selects the typed order.
    ''' </summary>
    Public Function NumberPadButtonClicked(buttonId As Integer) As Task
        Try
            ' Other button ids do nothing here; the typed digits reach NumberPadText through
            ' binding.
            If buttonId = 100 Then
                Dim orderId As Integer
                ' Text that is not a number leaves the selection as it was. The text is cleared in
                ' both cases, so "42" selects order 42 and empties the pad.
                If Integer.TryParse(NumberPadText, orderId) Then ActiveOrderId = orderId
                NumberPadText = String.Empty
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' The work is synchronous, so a completed task is returned.
        Return Task.CompletedTask
    End Function

#End Region

#Region "Print"

    ''' <summary>
    ''' Offers the receipt, and the kitchen tickets and signature slips the order has.
    ''' </summary>
    Private Async Function PrintShowConfirmation() As Task
        Try
            HidePanels()
            ' The receipt can always be printed. The other two buttons depend on what the server
            ' reports for the selected order.
            PrintReceiptEnabled = True
            PrintPrepEnabled = Await HttpClient.OrderHasPrepTickets(ActiveOrderId)
            PrintSignatureSlipEnabled = Await HttpClient.OrderHasSignatureSlips(ActiveOrderId)
            ' The external trigger button is offered only when not running as the tablet POS.
            PrintExternalTriggerButtonVisible = Not StartupParameters.IsTabletPos
            PrintConfirmationVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function PrintReceipt(externalTrigger As Boolean) As Task
        Try
            ' The flag is False from PrintReceiptCommand and True from
            ' PrintReceiptExternalTriggerCommand.
            Await PrintCustomerReceipt(ActiveOrderId, False, False, False, False, False, "", externalTrigger)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function PrintPrep() As Task
        Try
            ' Reprints the kitchen tickets of the selected order, with 0 as the second argument.
            Await HttpClient.ReprintPrepTickets(ActiveOrderId, 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function PrintSignatureSlip() As Task
        Try
            ' Uses the saved credit card slip and receipt printer settings from the data service,
            ' and the Sale slip type.
            Await Dataservice.PrintSignatureSlip(ActiveOrderId, True, 0, Dataservice.CreditCardSignatureSlipSettings,
                                                 Dataservice.ReceiptPrinterSettings, Enums.eSignatureSlipType.Sale)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Desktop"

    ''' <summary>
    ''' Backing fields of the desktop-only visibility properties below.
    ''' </summary>
    Private _TableStatusVisible As Boolean
    Private _CallCenterMessagesVisible As Boolean

    ''' <summary>
    ''' The order list of the desktop task panel: the parameter is the order type to show, 0 for all.
    ''' </summary>
    Public Property GetOrdersCommand As ICommand

    Public Property TableStatusVisible As Boolean
        Get
            Return _TableStatusVisible
        End Get
        Set(value As Boolean)
            If _TableStatusVisible = value Then Return
            _TableStatusVisible = value
            OnPropertyChanged(NameOf(TableStatusVisible))
        End Set
    End Property

    Public Property CallCenterMessagesVisible As Boolean
        Get
            Return _CallCenterMessagesVisible
        End Get
        Set(value As Boolean)
            If _CallCenterMessagesVisible = value Then Return
            _CallCenterMessagesVisible = value
            OnPropertyChanged(NameOf(CallCenterMessagesVisible))
        End Set
    End Property

    ''' <summary>
    ''' The table status picker saved a new status for an order: the list shows it and the picker
    ''' closes.
    ''' </summary>
    Public Sub TableStatusUpdated(orderId As Integer, tableStatusId As Integer)
        Try
            ' The card object is shared with OrdersListFiltered, so changing it here changes the
            ' shown item too. An order not in ordersList is skipped, but the picker still closes.
            Dim order = ordersList?.FirstOrDefault(Function(x) x.OrderId = orderId)
            If order IsNot Nothing Then order.TableStatusId = tableStatusId
            TableStatusVisible = False
            ' Rebuilding the filtered collection rebinds the list, which then shows the new status
            ' whether or not the item raises its own notice.
            FilterOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the open bar tabs only.
    ''' </summary>
    Public Async Function BarTabsFilterClicked() As Task
        Try
            Await GetOrders()
            ' Narrows the freshly loaded list, so the search text then applies to bar tabs only.
            ' Any later GetOrders, from a toggle or refresh, brings back the full list.
            ordersList = ordersList.Where(Function(x) x.IsBarTab).ToList
            FilterOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shows the web orders only.
    ''' </summary>
    Public Async Function WebOrdersFilterClicked() As Task
        Try
            Await GetOrders()
            ' Only orders with a WebOrderId above 0 are kept; as with bar tabs, the next reload
            ' restores the full list.
            ordersList = ordersList.Where(Function(x) x.WebOrderId > 0).ToList
            FilterOrders()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
