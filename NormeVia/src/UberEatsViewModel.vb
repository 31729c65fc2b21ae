' Holds the shared state of the Uber Eats inbox view model: a constructor that wires commands and
' the polling timer, a reset for the overlay panels, and the change-notifying properties that the
' other partial files read and write. Every property setter compares the new value with its
' backing field and leaves without notifying when they are equal; otherwise it stores the value
' and raises the change notification. Reference-typed properties compare with Object.Equals,
' strings with ordinal comparison, and numbers and flags with =. The visibility flags, filter
' flags and selections are the state through which MainButtonClicked, GetOrders, the timer and the
' action methods coordinate. The nested OutOfStockInfo row class keeps its display label in step
' with its out-of-stock flag.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports mastercharge
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Imports System.Windows.Input
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Ids of orders whose summary has already been printed. Entries are only ever added, in
    ''' GetOrders, so each order prints at most once during the life of this view model.
    ''' </summary>
    Private printJobsRendered As New List(Of String)

    ''' <summary>
    ''' Commands exist as soon as the view model is built. The option lists stay Nothing until
    ''' InitialSetup is called.
    ''' </summary>
    Public Sub New()

        ' Both calls share one Try, so an exception in SetCommands skips SetTimer and the view
        ' model is built without polling. The error is logged and swallowed either way, so
        ' construction itself never fails from here.
        Try

            SetCommands()
            ' The timer's first tick comes 30 seconds after construction, not at once. Until that
            ' tick or a refresh button press, Orders stays Nothing and the pending badge is not
            ' updated.
            SetTimer()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    ''' <summary>
    ''' Clears only the filter flags. Orders, the selected order and the panel flags keep their
    ''' values.
    ''' </summary>
    Friend Sub StartOver()

        ' Nothing is fetched here. The next GetOrders, from the timer or a refresh, then sends two
        ' empty filter strings because every flag is False.
        Try

            ResetFilters()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    ''' <summary>
    ''' Closes every overlay panel. MainButtonClicked calls this before almost every action, so a
    ''' panel added to the view model must also be cleared here, or it stays open behind the next
    ''' one.
    ''' </summary>
    Private Sub HideScreens()

        ' Each setter below raises a notification only when its flag actually changes, so closing
        ' panels that are already closed notifies nothing. The number pad and keyboard flags live
        ' on MainWindowViewModel and are not reset here.
        Try

            ' Both accept panels are cleared, scheduled and non-scheduled, as AcceptOrder also
            ' does after a successful accept.
            AcceptOrderConfirmationVisible = False
            AcceptScheduledOrderConfirmationVisible = False
            MarkOrderReadyConfirmationVisible = False
            CancelOrderConfirmationVisible = False
            OrderSummaryVisible = False
            UpdateOrderReadyTimeVisible = False
            AdjustOrderPriceVisible = False
            DeliveryPartnerFeedbackVisible = False
            ' ManageOrderVisible is only ever set to False in the code shown here; its True comes
            ' from a command set up in SetCommands.
            ManageOrderVisible = False
            OutOfStockVisible = False
            ' FulfillmentIssuesVisible is the last flag reset, and the "showfulfillmentissues" id
            ' in MainButtonClicked sets it back to True immediately after this call.
            FulfillmentIssuesVisible = False

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#Region " Properties "

    ''' <summary>
    ''' GetOrders replaces this collection as a whole rather than editing it. Because the check
    ''' below compares references, every replacement notifies the view.
    ''' </summary>
    Private _Orders As ObservableCollection(Of UberEatsOrdersListInfo.Datum)
    Public Property Orders As ObservableCollection(Of UberEatsOrdersListInfo.Datum)
        Get
            Return _Orders
        End Get
        Set(ByVal value As ObservableCollection(Of UberEatsOrdersListInfo.Datum))
            ' Object.Equals also treats two Nothing values as equal, so assigning Nothing while
            ' Orders is already Nothing raises no notification. Because GetOrders always builds a
            ' new collection, each fetch notifies the view even when the rows are identical to the
            ' previous fetch.
            If Object.Equals(_Orders, value) Then Exit Property
            _Orders = value
            OnPropertyChanged()
        End Set
    End Property

    Private _UberEatsDenyOrderReasons As ObservableCollection(Of DescriptionStringValuePair)
    ''' <summary>
    ''' Like the other option lists, this one stays Nothing until it is filled outside the
    ''' constructor. A reason code that is not found in it leaves the selected reason as Nothing.
    ''' </summary>
    Public Property UberEatsDenyOrderReasons As ObservableCollection(Of DescriptionStringValuePair)
        Get
            Return _UberEatsDenyOrderReasons
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionStringValuePair))
            If Object.Equals(_UberEatsDenyOrderReasons, value) Then Exit Property
            _UberEatsDenyOrderReasons = value
            OnPropertyChanged()
        End Set
    End Property

    Private _AdjustOrderPriceReasons As ObservableCollection(Of DescriptionStringValuePair)
    ''' <summary>
    ''' The option list behind SelectedAdjustOrderPriceReason. It stays Nothing until filled outside
    ''' the constructor, so lookups in it before then throw and are logged.
    ''' </summary>
    Public Property AdjustOrderPriceReasons As ObservableCollection(Of DescriptionStringValuePair)
        Get
            Return _AdjustOrderPriceReasons
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionStringValuePair))
            If Object.Equals(_AdjustOrderPriceReasons, value) Then Exit Property
            _AdjustOrderPriceReasons = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FulfillmentIssueTypes As ObservableCollection(Of DescriptionStringValuePair)
    ''' <summary>
    ''' Option list for fulfillment issue types, paired with SelectedFulfillmentIssueType. It stays
    ''' Nothing until it is filled outside the constructor.
    ''' </summary>
    Public Property FulfillmentIssueTypes As ObservableCollection(Of DescriptionStringValuePair)
        Get
            Return _FulfillmentIssueTypes
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionStringValuePair))
            If Object.Equals(_FulfillmentIssueTypes, value) Then Exit Property
            _FulfillmentIssueTypes = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FulfillmentActionTypes As ObservableCollection(Of DescriptionStringValuePair)
    ''' <summary>
    ''' Option list for fulfillment action types, paired with SelectedFulfillmentActionType. Like
    ''' the other lists, it is Nothing until filled.
    ''' </summary>
    Public Property FulfillmentActionTypes As ObservableCollection(Of DescriptionStringValuePair)
        Get
            Return _FulfillmentActionTypes
        End Get
        Set(ByVal value As ObservableCollection(Of DescriptionStringValuePair))
            If Object.Equals(_FulfillmentActionTypes, value) Then Exit Property
            _FulfillmentActionTypes = value
            OnPropertyChanged()
        End Set
    End Property

    Private _OutOfStockList As ObservableCollection(Of OutOfStockInfo)
    ''' <summary>
    ''' OutOfStockNotifyCustomer walks only the rows whose IsOutOfStock is True. A row whose
    ''' CartItemId matches no item in the first cart of SelectedOrder leaves its match as Nothing,
    ''' and reading that match throws. The whole request is then abandoned before anything is sent,
    ''' and only the error log records it.
    ''' </summary>
    Public Property OutOfStockList As ObservableCollection(Of OutOfStockInfo)
        Get
            Return _OutOfStockList
        End Get
        Set(ByVal value As ObservableCollection(Of OutOfStockInfo))
            If Object.Equals(_OutOfStockList, value) Then Exit Property
            _OutOfStockList = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' CancelOrder reads .Value directly, so this is expected to hold a pair.
    ''' ShowCancelOrderConfirmation sets a blank pair to mean "none chosen".
    ''' UberEatsCancelReasonClicked sets Nothing when the code is not in the list.
    ''' </summary>
    Private _SelectedUberEatsDenyOrderReason As DescriptionStringValuePair
    ''' <summary>
    ''' Both cancel arguments read .Value, so a Nothing here makes CancelOrder throw before the
    ''' platform call. The error is logged and the confirmation panel stays open.
    ''' </summary>
    Public Property SelectedUberEatsDenyOrderReason As DescriptionStringValuePair
        Get
            Return _SelectedUberEatsDenyOrderReason
        End Get
        Set(ByVal value As DescriptionStringValuePair)
            If Object.Equals(_SelectedUberEatsDenyOrderReason, value) Then Exit Property
            _SelectedUberEatsDenyOrderReason = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' AdjustOrderPrice reads .Value directly. Opening the panel sets a blank pair to mean "none
    ''' chosen". An unknown reason code sets Nothing.
    ''' </summary>
    Private _SelectedAdjustOrderPriceReason As DescriptionStringValuePair
    ''' <summary>
    ''' A Nothing here makes AdjustOrderPrice throw when it reads .Value. The exception is caught
    ''' and logged, no request is sent, and the panel stays open.
    ''' </summary>
    Public Property SelectedAdjustOrderPriceReason As DescriptionStringValuePair
        Get
            Return _SelectedAdjustOrderPriceReason
        End Get
        Set(ByVal value As DescriptionStringValuePair)
            If Object.Equals(_SelectedAdjustOrderPriceReason, value) Then Exit Property
            _SelectedAdjustOrderPriceReason = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The show commands set this by looking up an id in the current Orders. It is Nothing when the
    ''' id is not in the latest fetch, and every later action dereferences it.
    ''' </summary>
    Private _SelectedOrder As UberEatsOrdersListInfo.Datum
    ''' <summary>
    ''' AcceptOrder, MarkOrderReady, CancelOrder, UpdateOrderReadyTime, AdjustOrderPrice and
    ''' OutOfStockNotifyCustomer all read .id from this object. Because GetOrders replaces Orders
    ''' with new objects, this can still refer to an object from an older fetch until a show command
    ''' selects again.
    ''' </summary>
    Public Property SelectedOrder As UberEatsOrdersListInfo.Datum
        Get
            Return _SelectedOrder
        End Get
        Set(ByVal value As UberEatsOrdersListInfo.Datum)
            If Object.Equals(_SelectedOrder, value) Then Exit Property
            _SelectedOrder = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Set by GetOrderCount. Nothing means the count was unavailable, and the badge is then reset.
    ''' </summary>
    Private _OrderCount As UberEatsOrderCountInfo
    ''' <summary>
    ''' GetOrderCount assigns this and then raises the notification a second time, so the view
    ''' refreshes even when this setter exits early.
    ''' </summary>
    Public Property OrderCount As UberEatsOrderCountInfo
        Get
            Return _OrderCount
        End Get
        Set(ByVal value As UberEatsOrderCountInfo)
            If Object.Equals(_OrderCount, value) Then Exit Property
            _OrderCount = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SelectedFulfillmentIssueType As DescriptionStringValuePair
    ''' <summary>
    ''' Option selected from FulfillmentIssueTypes. Object.Equals decides whether a new choice
    ''' counts as a change.
    ''' </summary>
    Public Property SelectedFulfillmentIssueType As DescriptionStringValuePair
        Get
            Return _SelectedFulfillmentIssueType
        End Get
        Set(ByVal value As DescriptionStringValuePair)
            If Object.Equals(_SelectedFulfillmentIssueType, value) Then Exit Property
            _SelectedFulfillmentIssueType = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SelectedFulfilmentIssueItemCartId As String
    Public Property SelectedFulfilmentIssueItemCartId As String
        Get
            Return _SelectedFulfilmentIssueItemCartId
        End Get
        Set(ByVal value As String)
            ' The ordinal comparison is case-sensitive, so "A1" replaced by "a1" counts as a
            ' change. Nothing and the empty string also differ under String.Equals, so switching
            ' between them notifies.
            If String.Equals(_SelectedFulfilmentIssueItemCartId, value, StringComparison.Ordinal) Then Exit Property
            _SelectedFulfilmentIssueItemCartId = value
            OnPropertyChanged()
        End Set
    End Property

    Private _SelectedFulfillmentActionType As DescriptionStringValuePair
    ''' <summary>
    ''' Option selected from FulfillmentActionTypes. It is compared with Object.Equals, like the
    ''' other selection properties.
    ''' </summary>
    Public Property SelectedFulfillmentActionType As DescriptionStringValuePair
        Get
            Return _SelectedFulfillmentActionType
        End Get
        Set(ByVal value As DescriptionStringValuePair)
            If Object.Equals(_SelectedFulfillmentActionType, value) Then Exit Property
            _SelectedFulfillmentActionType = value
            OnPropertyChanged()
        End Set
    End Property

#Region " Button Commands "

    Private _ShowAcceptOrderConfirmationCommand As ICommand
    ''' <summary>
    ''' The show commands look up the order by id in the current Orders and open a panel. The
    ''' matching "...confirm" id in MainButtonClicked then acts on the SelectedOrder set here.
    ''' </summary>
    Public Property ShowAcceptOrderConfirmationCommand As ICommand
        Get
            Return _ShowAcceptOrderConfirmationCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShowAcceptOrderConfirmationCommand, value) Then Exit Property
            _ShowAcceptOrderConfirmationCommand = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The parameter is the button id that MainButtonClicked switches on.
    ''' </summary>
    Private _MainButtonCommand As ICommand
    ''' <summary>
    ''' Unknown ids still close every overlay, because HideScreens runs before the Select Case. The
    ''' only exceptions are the two price-entry ids.
    ''' </summary>
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_MainButtonCommand, value) Then Exit Property
            _MainButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The parameter is a string of minutes. UberEatsMinutesClicked converts it to Integer.
    ''' </summary>
    Private _UberEatsMinutesCommand As ICommand
    ''' <summary>
    ''' A pressed minute button sets SelectedUberEatsMinutes. It is then read by AcceptOrder, with
    ''' its fallback, or by UpdateOrderReadyTime, without one.
    ''' </summary>
    Public Property UberEatsMinutesCommand As ICommand
        Get
            Return _UberEatsMinutesCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_UberEatsMinutesCommand, value) Then Exit Property
            _UberEatsMinutesCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StateFilterCommand As ICommand
    ''' <summary>
    ''' The state flags that this command toggles are read only when GetOrders next runs. Their
    ''' setters notify the view but do not trigger a fetch themselves.
    ''' </summary>
    Public Property StateFilterCommand As ICommand
        Get
            Return _StateFilterCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_StateFilterCommand, value) Then Exit Property
            _StateFilterCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StatusFilterCommand As ICommand
    ''' <summary>
    ''' The status flags work the same way as the state flags. StatusFromStatusId always writes the
    ''' codes in the order SCHEDULED, ACTIVE, COMPLETED, whatever order they were ticked in.
    ''' </summary>
    Public Property StatusFilterCommand As ICommand
        Get
            Return _StatusFilterCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_StatusFilterCommand, value) Then Exit Property
            _StatusFilterCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowOrderSummaryCommand As ICommand
    ''' <summary>
    ''' The summary text shown here was built by OrderSummary during the last GetOrders. It
    ''' therefore reflects that fetch, not the platform's state at the moment of viewing.
    ''' </summary>
    Public Property ShowOrderSummaryCommand As ICommand
        Get
            Return _ShowOrderSummaryCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShowOrderSummaryCommand, value) Then Exit Property
            _ShowOrderSummaryCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowMarkOrderReadyConfirmationCommand As ICommand
    ''' <summary>
    ''' Opens the confirmation panel for marking the selected order ready. MarkOrderReady closes it
    ''' only on success and does not refresh the list.
    ''' </summary>
    Public Property ShowMarkOrderReadyConfirmationCommand As ICommand
        Get
            Return _ShowMarkOrderReadyConfirmationCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShowMarkOrderReadyConfirmationCommand, value) Then Exit Property
            _ShowMarkOrderReadyConfirmationCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowCancelOrderConfirmationCommand As ICommand
    ''' <summary>
    ''' Opens the confirmation panel for cancelling the selected order. CancelOrder refreshes the
    ''' list only after a successful cancel; on failure the panel stays open for another try.
    ''' </summary>
    Public Property ShowCancelOrderConfirmationCommand As ICommand
        Get
            Return _ShowCancelOrderConfirmationCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShowCancelOrderConfirmationCommand, value) Then Exit Property
            _ShowCancelOrderConfirmationCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ShowManageOrderCommand As ICommand
    ''' <summary>
    ''' Opens the panel that ManageOrderVisible controls. HideScreens closes it again before almost
    ''' every other action.
    ''' </summary>
    Public Property ShowManageOrderCommand As ICommand
        Get
            Return _ShowManageOrderCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ShowManageOrderCommand, value) Then Exit Property
            _ShowManageOrderCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CancelReasonCommand As ICommand
    ''' <summary>
    ''' The chosen reason feeds SelectedUberEatsDenyOrderReason, whose .Value CancelOrder sends as
    ''' the reason code.
    ''' </summary>
    Public Property CancelReasonCommand As ICommand
        Get
            Return _CancelReasonCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_CancelReasonCommand, value) Then Exit Property
            _CancelReasonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ItemOutOfStockCommand As ICommand
    ''' <summary>
    ''' Toggling a row flips that row's IsOutOfStock flag and recalculates
    ''' OutOfStockNotifyCustomerButtonEnabled. When two rows share a CartItemId, only the first is
    ''' matched.
    ''' </summary>
    Public Property ItemOutOfStockCommand As ICommand
        Get
            Return _ItemOutOfStockCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_ItemOutOfStockCommand, value) Then Exit Property
            _ItemOutOfStockCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _AdjustOrderPriceReasonCommand As ICommand
    ''' <summary>
    ''' The chosen reason feeds SelectedAdjustOrderPriceReason, whose .Value is sent by
    ''' AdjustOrderPrice.
    ''' </summary>
    Public Property AdjustOrderPriceReasonCommand As ICommand
        Get
            Return _AdjustOrderPriceReasonCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_AdjustOrderPriceReasonCommand, value) Then Exit Property
            _AdjustOrderPriceReasonCommand = value
            OnPropertyChanged()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Text forms of the scheduled delivery window. They are filled only when the accept
    ''' confirmation opens for a scheduled order.
    ''' </summary>
    Private _ScheduledOrderStartTime As String
    ''' <summary>
    ''' Values for display only. AcceptOrder sends minutes, not these times.
    ''' </summary>
    Public Property ScheduledOrderStartTime As String
        Get
            Return _ScheduledOrderStartTime
        End Get
        Set(ByVal value As String)
            If String.Equals(_ScheduledOrderStartTime, value, StringComparison.Ordinal) Then Exit Property
            _ScheduledOrderStartTime = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ScheduledOrderEndTime As String
    Public Property ScheduledOrderEndTime As String
        Get
            Return _ScheduledOrderEndTime
        End Get
        Set(ByVal value As String)
            If String.Equals(_ScheduledOrderEndTime, value, StringComparison.Ordinal) Then Exit Property
            _ScheduledOrderEndTime = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Optional free text from the on-screen keyboard. When it is non-empty, CancelOrder sends it
    ''' as the message in place of the selected code.
    ''' </summary>
    Private _UberEatsDenyOrderReason As String
    ''' <summary>
    ''' VB's Len returns 0 for Nothing, so a Nothing here behaves like an empty string in
    ''' CancelOrder. The selected code's Value is then sent as the message.
    ''' </summary>
    Public Property UberEatsDenyOrderReason As String
        Get
            Return _UberEatsDenyOrderReason
        End Get
        Set(ByVal value As String)
            If String.Equals(_UberEatsDenyOrderReason, value, StringComparison.Ordinal) Then Exit Property
            _UberEatsDenyOrderReason = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Held as text because it comes from the number pad. Opening the adjust panel resets it to
    ''' "0", and it is passed to the platform call unchanged.
    ''' </summary>
    Private _UberEatsAdjustPriceAmount As String
    ''' <summary>
    ''' Passed to UberEatsAdjustPriceAmount as text, with no parsing or range check here. The number
    ''' pad is started with a range of 0 to 500 for this entry.
    ''' </summary>
    Public Property UberEatsAdjustPriceAmount As String
        Get
            Return _UberEatsAdjustPriceAmount
        End Get
        Set(ByVal value As String)
            If String.Equals(_UberEatsAdjustPriceAmount, value, StringComparison.Ordinal) Then Exit Property
            _UberEatsAdjustPriceAmount = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Cleared when the adjust panel opens.
    ''' </summary>
    Private _UberEatsAdjustPriceReason As String
    Public Property UberEatsAdjustPriceReason As String
        Get
            Return _UberEatsAdjustPriceReason
        End Get
        Set(ByVal value As String)
            If String.Equals(_UberEatsAdjustPriceReason, value, StringComparison.Ordinal) Then Exit Property
            _UberEatsAdjustPriceReason = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' -1 means no minutes were chosen. AcceptOrder maps any value of 0 or less to 120;
    ''' UpdateOrderReadyTime sends the value as it is.
    ''' </summary>
    Private _SelectedUberEatsMinutes As Integer
    ''' <summary>
    ''' The field starts at 0, which AcceptOrder also maps to 120. For example, 0 or -1 gives 120
    ''' and 15 gives 15. UpdateOrderReadyTime would send 0 or -1 as they are.
    ''' </summary>
    Public Property SelectedUberEatsMinutes As Integer
        Get
            Return _SelectedUberEatsMinutes
        End Get
        Set(ByVal value As Integer)
            If _SelectedUberEatsMinutes = value Then Exit Property
            _SelectedUberEatsMinutes = value
            OnPropertyChanged()
        End Set
    End Property

    Private _OfferedOrdersCount As Integer
    Public Property OfferedOrdersCount As Integer
        Get
            Return _OfferedOrdersCount
        End Get
        Set(ByVal value As Integer)
            If _OfferedOrdersCount = value Then Exit Property
            _OfferedOrdersCount = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ScheduledOrdersCount As Integer
    Public Property ScheduledOrdersCount As Integer
        Get
            Return _ScheduledOrdersCount
        End Get
        Set(ByVal value As Integer)
            If _ScheduledOrdersCount = value Then Exit Property
            _ScheduledOrdersCount = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FailedOrdersCount As Integer
    Public Property FailedOrdersCount As Integer
        Get
            Return _FailedOrdersCount
        End Get
        Set(ByVal value As Integer)
            If _FailedOrdersCount = value Then Exit Property
            _FailedOrdersCount = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each flag below shows one overlay panel. HideScreens resets them all to False at once.
    ''' </summary>
    Private _AcceptOrderConfirmationVisible As Boolean
    ''' <summary>
    ''' Cleared on a successful accept together with the scheduled variant. After a failed accept it
    ''' stays open, even though the list is refreshed either way.
    ''' </summary>
    Public Property AcceptOrderConfirmationVisible As Boolean
        Get
            Return _AcceptOrderConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _AcceptOrderConfirmationVisible = value Then Exit Property
            _AcceptOrderConfirmationVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _AcceptScheduledOrderConfirmationVisible As Boolean
    ''' <summary>
    ''' Shown in place of the plain accept panel when the selected order is scheduled. It pairs with
    ''' ScheduledOrderStartTime and ScheduledOrderEndTime.
    ''' </summary>
    Public Property AcceptScheduledOrderConfirmationVisible As Boolean
        Get
            Return _AcceptScheduledOrderConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _AcceptScheduledOrderConfirmationVisible = value Then Exit Property
            _AcceptScheduledOrderConfirmationVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _OrderSummaryVisible As Boolean
    Public Property OrderSummaryVisible As Boolean
        Get
            Return _OrderSummaryVisible
        End Get
        Set(ByVal value As Boolean)
            If _OrderSummaryVisible = value Then Exit Property
            _OrderSummaryVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _MarkOrderReadyConfirmationVisible As Boolean
    ''' <summary>
    ''' MarkOrderReady clears this only when the platform call returns an empty string. An error
    ''' message leaves the panel open.
    ''' </summary>
    Public Property MarkOrderReadyConfirmationVisible As Boolean
        Get
            Return _MarkOrderReadyConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _MarkOrderReadyConfirmationVisible = value Then Exit Property
            _MarkOrderReadyConfirmationVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _CancelOrderConfirmationVisible As Boolean
    ''' <summary>
    ''' CancelOrder clears this only on success and then refreshes the list. After a failure the
    ''' panel and its chosen reason remain for another try.
    ''' </summary>
    Public Property CancelOrderConfirmationVisible As Boolean
        Get
            Return _CancelOrderConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _CancelOrderConfirmationVisible = value Then Exit Property
            _CancelOrderConfirmationVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _UpdateOrderReadyTimeVisible As Boolean
    ''' <summary>
    ''' Set True by the "showupdateorderreadytime" id after HideScreens. UpdateOrderReadyTime clears
    ''' it only on success.
    ''' </summary>
    Public Property UpdateOrderReadyTimeVisible As Boolean
        Get
            Return _UpdateOrderReadyTimeVisible
        End Get
        Set(ByVal value As Boolean)
            If _UpdateOrderReadyTimeVisible = value Then Exit Property
            _UpdateOrderReadyTimeVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _AdjustOrderPriceVisible As Boolean
    ''' <summary>
    ''' Stays open while the number pad or keyboard is in use, because those two ids in
    ''' MainButtonClicked skip HideScreens. Every other id closes it.
    ''' </summary>
    Public Property AdjustOrderPriceVisible As Boolean
        Get
            Return _AdjustOrderPriceVisible
        End Get
        Set(ByVal value As Boolean)
            If _AdjustOrderPriceVisible = value Then Exit Property
            _AdjustOrderPriceVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _DeliveryPartnerFeedbackVisible As Boolean
    Public Property DeliveryPartnerFeedbackVisible As Boolean
        Get
            Return _DeliveryPartnerFeedbackVisible
        End Get
        Set(ByVal value As Boolean)
            If _DeliveryPartnerFeedbackVisible = value Then Exit Property
            _DeliveryPartnerFeedbackVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _ManageOrderVisible As Boolean
    ''' <summary>
    ''' HideScreens is the only place shown that resets this flag.
    ''' </summary>
    Public Property ManageOrderVisible As Boolean
        Get
            Return _ManageOrderVisible
        End Get
        Set(ByVal value As Boolean)
            If _ManageOrderVisible = value Then Exit Property
            _ManageOrderVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _FulfillmentIssuesVisible As Boolean
    Public Property FulfillmentIssuesVisible As Boolean
        Get
            Return _FulfillmentIssuesVisible
        End Get
        Set(ByVal value As Boolean)
            If _FulfillmentIssuesVisible = value Then Exit Property
            _FulfillmentIssuesVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Private _OutOfStockVisible As Boolean
    ''' <summary>
    ''' Also cleared by the "hideoutofstock" id, which runs after HideScreens has already reset it,
    ''' so that assignment raises no second notification.
    ''' </summary>
    Public Property OutOfStockVisible As Boolean
        Get
            Return _OutOfStockVisible
        End Get
        Set(ByVal value As Boolean)
            If _OutOfStockVisible = value Then Exit Property
            _OutOfStockVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' True only while at least one row is ticked out of stock. It is recalculated on every toggle
    ''' and reset to False when the list is rebuilt.
    ''' </summary>
    Private _OutOfStockNotifyCustomerButtonEnabled As Boolean
    ''' <summary>
    ''' The view presumably binds this to the notify button. OutOfStockNotifyCustomer itself does
    ''' not check it, so an empty selection would send a request with no issues.
    ''' </summary>
    Public Property OutOfStockNotifyCustomerButtonEnabled As Boolean
        Get
            Return _OutOfStockNotifyCustomerButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _OutOfStockNotifyCustomerButtonEnabled = value Then Exit Property
            _OutOfStockNotifyCustomerButtonEnabled = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each state flag adds one code to StateFromStateId. With none ticked, an empty state filter
    ''' is sent.
    ''' </summary>
    Private _StateFilterOffered As Boolean
    ''' <summary>
    ''' For example, Offered alone gives "OFFERED", and Offered with Handed Off gives
    ''' "OFFERED,HANDED_OFF". The order always follows the If chain in StateFromStateId, not the
    ''' order of ticking.
    ''' </summary>
    Public Property StateFilterOffered As Boolean
        Get
            Return _StateFilterOffered
        End Get
        Set(ByVal value As Boolean)
            If _StateFilterOffered = value Then Exit Property
            _StateFilterOffered = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StateFilterAccepted As Boolean
    Public Property StateFilterAccepted As Boolean
        Get
            Return _StateFilterAccepted
        End Get
        Set(ByVal value As Boolean)
            If _StateFilterAccepted = value Then Exit Property
            _StateFilterAccepted = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StateFilterHandedOff As Boolean
    Public Property StateFilterHandedOff As Boolean
        Get
            Return _StateFilterHandedOff
        End Get
        Set(ByVal value As Boolean)
            If _StateFilterHandedOff = value Then Exit Property
            _StateFilterHandedOff = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StateFilterSucceeded As Boolean
    Public Property StateFilterSucceeded As Boolean
        Get
            Return _StateFilterSucceeded
        End Get
        Set(ByVal value As Boolean)
            If _StateFilterSucceeded = value Then Exit Property
            _StateFilterSucceeded = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StateFilterFailed As Boolean
    Public Property StateFilterFailed As Boolean
        Get
            Return _StateFilterFailed
        End Get
        Set(ByVal value As Boolean)
            If _StateFilterFailed = value Then Exit Property
            _StateFilterFailed = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each status flag adds one code to StatusFromStatusId. With none ticked, an empty status
    ''' filter is sent.
    ''' </summary>
    Private _StatusFilterActive As Boolean
    ''' <summary>
    ''' Active alone gives "ACTIVE". Scheduled, Active and Completed together give
    ''' "SCHEDULED,ACTIVE,COMPLETED".
    ''' </summary>
    Public Property StatusFilterActive As Boolean
        Get
            Return _StatusFilterActive
        End Get
        Set(ByVal value As Boolean)
            If _StatusFilterActive = value Then Exit Property
            _StatusFilterActive = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StatusFilterScheduled As Boolean
    Public Property StatusFilterScheduled As Boolean
        Get
            Return _StatusFilterScheduled
        End Get
        Set(ByVal value As Boolean)
            If _StatusFilterScheduled = value Then Exit Property
            _StatusFilterScheduled = value
            OnPropertyChanged()
        End Set
    End Property

    Private _StatusFilterCompleted As Boolean
    Public Property StatusFilterCompleted As Boolean
        Get
            Return _StatusFilterCompleted
        End Get
        Set(ByVal value As Boolean)
            If _StatusFilterCompleted = value Then Exit Property
            _StatusFilterCompleted = value
            OnPropertyChanged()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' One row of the out-of-stock list, either an ordered item or one of its selected modifiers.
    ''' Rows are keyed by CartItemId.
    ''' </summary>
    Public Class OutOfStockInfo

        Inherits ViewModels.Base.BaseViewModel

        ''' <summary>
        ''' Because the field starts False and the setter exits when the value is unchanged,
        ''' assigning False to a new row leaves OutOfStockText unset. Such a row gets its label only
        ''' from a direct OutOfStockText assignment.
        ''' </summary>
        Private _isOutOfStock As Boolean
        Public Property IsOutOfStock As Boolean
            Get
                Return _isOutOfStock
            End Get
            Set(ByVal value As Boolean)
                If _isOutOfStock = value Then Exit Property
                _isOutOfStock = value
                ' The label follows the flag, so the view never shows a ticked row as available or
                ' the reverse.
                OutOfStockText = If(value, "OUT OF STOCK", TT_AVAILABLE)
                ' The IsOutOfStock notification is raised after OutOfStockText has already
                ' changed. A listener reacting to the flag therefore reads the matching label.
                MyBase.OnPropertyChanged()
            End Set
        End Property

        Private _ItemName As String
        Public Property ItemName As String
            Get
                Return _ItemName
            End Get
            Set(ByVal value As String)
                If String.Equals(_ItemName, value, StringComparison.Ordinal) Then Exit Property
                _ItemName = value
                OnPropertyChanged()
            End Set
        End Property

        Private _Price As Double
        ''' <summary>
        ''' Compared with plain =, so any change to the Double, however small, raises a
        ''' notification.
        ''' </summary>
        Public Property Price As Double
            Get
                Return _Price
            End Get
            Set(ByVal value As Double)
                If _Price = value Then Exit Property
                _Price = value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' The key that ItemOutOfStockClicked and OutOfStockNotifyCustomer look rows up by. When
        ''' two rows share an id, only the first is matched.
        ''' </summary>
        Private _CartItemId As String
        ''' <summary>
        ''' OutOfStockNotifyCustomer copies this into cart_item_id and matches it against the first
        ''' cart's items. A modifier row whose id is not an item id there has no match.
        ''' </summary>
        Public Property CartItemId As String
            Get
                Return _CartItemId
            End Get
            Set(ByVal value As String)
                If String.Equals(_CartItemId, value, StringComparison.Ordinal) Then Exit Property
                _CartItemId = value
                OnPropertyChanged()
            End Set
        End Property

        Private _OutOfStockText As String
        ''' <summary>
        ''' Holds either "OUT OF STOCK" or TT_AVAILABLE while it is driven by IsOutOfStock. A direct
        ''' assignment can put any other text here.
        ''' </summary>
        Public Property OutOfStockText As String
            Get
                Return _OutOfStockText
            End Get
            Set(ByVal value As String)
                If String.Equals(_OutOfStockText, value, StringComparison.Ordinal) Then Exit Property
                _OutOfStockText = value
                OnPropertyChanged()
            End Set
        End Property

    End Class

End Class
