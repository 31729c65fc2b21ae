' Drives the main point-of-sale window: bindable flags decide which screen or panel is shown, and
' the login, time-clock and order-type flow moves the user between them. The constructor registers
' messenger handlers and builds the commands, then hides every screen before InitialSetup requests
' the login screen. After login, UserLoggedIn checks permissions, SetUserPermissionsMainWindow and
' SetTimeClock route to the time clock or a default order type, and OrderTypeSelectedXamarin opens
' the seating chart or customer info or starts an order. Other view models and pages are reached
' through the weak-reference messenger, the IoC container and ServiceReferences.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.OrderEntry
Imports CloudClient
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports MobileEntities
Imports LormeTia
Imports LormeTia.StandardMessages
Imports SettingsHelpers
Imports PosExtensions.Utilities

Partial Public Class MainWindowViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Setters in this class share one pattern: return early when the value is unchanged, otherwise
    ''' store it and raise PropertyChanged, so bindings fire only on real changes. This one also
    ''' sends FocusMainWindowMessage after every change, whether showing or hiding, so
    ''' HideMainScreens and LoginShowHide send it when they close an open order entry screen.
    ''' </summary>
    Private _orderEntryVisible As Boolean
    Public Property OrderEntryVisible() As Boolean
        Get
            Return _orderEntryVisible
        End Get
        Set(value As Boolean)
            If _orderEntryVisible = value Then Return
            _orderEntryVisible = value
            OnPropertyChanged(NameOf(OrderEntryVisible))
            WeakReferenceMessenger.Default.Send(New FocusMainWindowMessage())
        End Set
    End Property

    ''' <summary>
    ''' Computed from Dataservice with no backing field, so bindings only see a new value after
    ''' SetDebugLogEnabled raises the change notification.
    ''' </summary>
    Public ReadOnly Property DebugLogEnabled As Boolean
        Get
            Return Dataservice.DebugLogEnabled
        End Get
    End Property


    Private _SubmitConfirmationVisible As Boolean
    Public Property SubmitConfirmationVisible As Boolean
        Get
            Return _SubmitConfirmationVisible
        End Get
        Set(value As Boolean)
            If _SubmitConfirmationVisible = value Then Return
            _SubmitConfirmationVisible = value
            OnPropertyChanged(NameOf(SubmitConfirmationVisible))
        End Set
    End Property

    Private _AgeVerificationVisible As Boolean
    Public Property AgeVerificationVisible As Boolean
        Get
            Return _AgeVerificationVisible
        End Get
        Set(value As Boolean)
            If _AgeVerificationVisible = value Then Return
            _AgeVerificationVisible = value
            OnPropertyChanged(NameOf(AgeVerificationVisible))
        End Set
    End Property

    Private _RoomChargeVisible As Boolean
    Public Property RoomChargeVisible As Boolean
        Get
            Return _RoomChargeVisible
        End Get
        Set(value As Boolean)
            If _RoomChargeVisible = value Then Return
            _RoomChargeVisible = value
            OnPropertyChanged(NameOf(RoomChargeVisible))
        End Set
    End Property


    Private _NewBarTabVisible As Boolean
    Public Property NewBarTabVisible As Boolean
        Get
            Return _NewBarTabVisible
        End Get
        Set(value As Boolean)
            If _NewBarTabVisible = value Then Return
            _NewBarTabVisible = value
            OnPropertyChanged(NameOf(NewBarTabVisible))
        End Set
    End Property

    ''' <summary>
    ''' SetAutoLogout shows this once less than 70 percent of the interval remains; InitialSetup and
    ''' LoginShowHide force it off.
    ''' </summary>
    Private _AutoLogoutVisible As Boolean
    Public Property AutoLogoutVisible As Boolean
        Get
            Return _AutoLogoutVisible
        End Get
        Set(value As Boolean)
            If _AutoLogoutVisible = value Then Return
            _AutoLogoutVisible = value
            OnPropertyChanged(NameOf(AutoLogoutVisible))
        End Set
    End Property

    ''' <summary>
    ''' In this class it is set True only by the non-Xamarin path of OrderTypeSelected, and cleared
    ''' by CustomerInfoContinue and HideMainScreens.
    ''' </summary>
    Private _CustomerInfoVisible As Boolean
    Public Property CustomerInfoVisible As Boolean
        Get
            Return _CustomerInfoVisible
        End Get
        Set(value As Boolean)
            If _CustomerInfoVisible = value Then Return
            _CustomerInfoVisible = value
            OnPropertyChanged(NameOf(CustomerInfoVisible))
        End Set
    End Property

    ''' <summary>
    ''' SetUserPermissionsMainWindow and SetTimeClock set this through
    ''' ServiceReferences.MainWindowRef() rather than through Me.
    ''' </summary>
    Private _TimeClockVisible As Boolean
    Public Property TimeClockVisible As Boolean
        Get
            Return _TimeClockVisible
        End Get
        Set(value As Boolean)
            If _TimeClockVisible = value Then Return
            _TimeClockVisible = value
            OnPropertyChanged(NameOf(TimeClockVisible))
        End Set
    End Property

    Private _CreditCardsVisible As Boolean
    Public Property CreditCardsVisible As Boolean
        Get
            Return _CreditCardsVisible
        End Get
        Set(value As Boolean)
            If _CreditCardsVisible = value Then Return
            _CreditCardsVisible = value
            OnPropertyChanged(NameOf(CreditCardsVisible))
        End Set
    End Property

    Private _ManagerVisible As Boolean
    Public Property ManagerVisible As Boolean
        Get
            Return _ManagerVisible
        End Get
        Set(value As Boolean)
            If _ManagerVisible = value Then Return
            _ManagerVisible = value
            OnPropertyChanged(NameOf(ManagerVisible))
        End Set
    End Property

    Private _KeyboardVisible As Boolean
    Public Property KeyboardVisible As Boolean
        Get
            Return _KeyboardVisible
        End Get
        Set(value As Boolean)
            If _KeyboardVisible = value Then Return
            _KeyboardVisible = value
            OnPropertyChanged(NameOf(KeyboardVisible))
        End Set
    End Property

    Private _NumberPadVisible As Boolean
    Public Property NumberPadVisible As Boolean
        Get
            Return _NumberPadVisible
        End Get
        Set(value As Boolean)
            If _NumberPadVisible = value Then Return
            _NumberPadVisible = value
            OnPropertyChanged(NameOf(NumberPadVisible))
        End Set
    End Property

    Private _ScaleWeightVisible As Boolean
    Public Property ScaleWeightVisible As Boolean
        Get
            Return _ScaleWeightVisible
        End Get
        Set(value As Boolean)
            If _ScaleWeightVisible = value Then Return
            _ScaleWeightVisible = value
            OnPropertyChanged(NameOf(ScaleWeightVisible))
        End Set
    End Property

    Private _DateTimeSelectionVisible As Boolean
    Public Property DateTimeSelectionVisible As Boolean
        Get
            Return _DateTimeSelectionVisible
        End Get
        Set(value As Boolean)
            If _DateTimeSelectionVisible = value Then Return
            _DateTimeSelectionVisible = value
            OnPropertyChanged(NameOf(DateTimeSelectionVisible))
        End Set
    End Property

    Private _WebOrderStatusVisible As Boolean
    Public Property WebOrderStatusVisible As Boolean
        Get
            Return _WebOrderStatusVisible
        End Get
        Set(value As Boolean)
            If _WebOrderStatusVisible = value Then Return
            _WebOrderStatusVisible = value
            OnPropertyChanged(NameOf(WebOrderStatusVisible))
        End Set
    End Property

    Private _SeatingChartVisible As Boolean
    Public Property SeatingChartVisible As Boolean
        Get
            Return _SeatingChartVisible
        End Get
        Set(value As Boolean)
            If _SeatingChartVisible = value Then Return
            _SeatingChartVisible = value
            OnPropertyChanged(NameOf(SeatingChartVisible))
        End Set
    End Property

    ''' <summary>
    ''' Neither HideMainScreens nor HideCenterScreens touches this flag; it changes through the
    ''' constructor, SetLoginScreenVisible and LoginShowHide.
    ''' </summary>
    Private _LoginScreenVisible As Boolean
    Public Property LoginScreenVisible As Boolean
        Get
            Return _LoginScreenVisible
        End Get
        Set(value As Boolean)
            If _LoginScreenVisible = value Then Return
            _LoginScreenVisible = value
            OnPropertyChanged(NameOf(LoginScreenVisible))
        End Set
    End Property

    Private _NoSaleVisible As Boolean
    Public Property NoSaleVisible As Boolean
        Get
            Return _NoSaleVisible
        End Get
        Set(value As Boolean)
            If _NoSaleVisible = value Then Return
            _NoSaleVisible = value
            OnPropertyChanged(NameOf(NoSaleVisible))
        End Set
    End Property

    Private _PayoutVisible As Boolean
    Public Property PayoutVisible As Boolean
        Get
            Return _PayoutVisible
        End Get
        Set(value As Boolean)
            If _PayoutVisible = value Then Return
            _PayoutVisible = value
            OnPropertyChanged(NameOf(PayoutVisible))
        End Set
    End Property

    Private _EmployeeMessagesVisible As Boolean
    Public Property EmployeeMessagesVisible As Boolean
        Get
            Return _EmployeeMessagesVisible
        End Get
        Set(value As Boolean)
            If _EmployeeMessagesVisible = value Then Return
            _EmployeeMessagesVisible = value
            OnPropertyChanged(NameOf(EmployeeMessagesVisible))
        End Set
    End Property

    Private _DeliveriesVisible As Boolean
    Public Property DeliveriesVisible As Boolean
        Get
            Return _DeliveriesVisible
        End Get
        Set(value As Boolean)
            If _DeliveriesVisible = value Then Return
            _DeliveriesVisible = value
            OnPropertyChanged(NameOf(DeliveriesVisible))
        End Set
    End Property

    Private _SmsEditorVisible As Boolean
    Public Property SmsEditorVisible As Boolean
        Get
            Return _SmsEditorVisible
        End Get
        Set(value As Boolean)
            If _SmsEditorVisible = value Then Return
            _SmsEditorVisible = value
            OnPropertyChanged(NameOf(SmsEditorVisible))
        End Set
    End Property

    Private _UberEatsVisible As Boolean
    Public Property UberEatsVisible As Boolean
        Get
            Return _UberEatsVisible
        End Get
        Set(value As Boolean)
            If _UberEatsVisible = value Then Return
            _UberEatsVisible = value
            OnPropertyChanged(NameOf(UberEatsVisible))
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals uses the type's own Equals if it defines one, otherwise reference identity.
    ''' HideProgramUpdateCommand changes UpdateAvailable on the current instance in place, which
    ''' raises no change for this property.
    ''' </summary>
    Private _AndroidPosReleaseInfo As AndroidPosReleaseInfo
    Public Property AndroidPosReleaseInfo As AndroidPosReleaseInfo
        Get
            Return _AndroidPosReleaseInfo
        End Get
        Set(value As AndroidPosReleaseInfo)
            If Object.Equals(_AndroidPosReleaseInfo, value) Then Return
            _AndroidPosReleaseInfo = value
            OnPropertyChanged(NameOf(AndroidPosReleaseInfo))
        End Set
    End Property

    ''' <summary>
    ''' Like OrderEntryVisible and SettleVisible, this sends FocusMainWindowMessage after each
    ''' change, so HideCenterScreens sends it when it closes open gift cards.
    ''' </summary>
    Private _giftCardsVisible As Boolean
    Public Property GiftCardsVisible As Boolean
        Get
            Return _giftCardsVisible
        End Get
        Set(value As Boolean)
            If _giftCardsVisible = value Then Return
            _giftCardsVisible = value
            OnPropertyChanged(NameOf(GiftCardsVisible))
            WeakReferenceMessenger.Default.Send(New FocusMainWindowMessage())
        End Set
    End Property

    Private _settleVisible As Boolean
    Public Property SettleVisible As Boolean
        Get
            Return _settleVisible
        End Get
        Set(value As Boolean)
            If _settleVisible = value Then Return
            _settleVisible = value
            OnPropertyChanged(NameOf(SettleVisible))
            WeakReferenceMessenger.Default.Send(New FocusMainWindowMessage())
        End Set
    End Property

    ''' <summary>
    ''' InitialSetup sets this from the AutoLogoutInterval setting. CInt rounds that value to the
    ''' nearest integer, with halves going to the even neighbour, so 20.5 becomes 20. While a
    ''' debugger is attached the value is 50000 instead.
    ''' </summary>
    Private _AutoLogoutValue As Integer
    Public Property AutoLogoutValue As Integer
        Get
            Return _AutoLogoutValue
        End Get
        Set(value As Integer)
            If _AutoLogoutValue = value Then Return
            _AutoLogoutValue = value
            OnPropertyChanged(NameOf(AutoLogoutValue))
        End Set
    End Property

    Private _AutoLogoutForegroundColor As String
    Public Property AutoLogoutForegroundColor As String
        Get
            Return _AutoLogoutForegroundColor
        End Get
        Set(value As String)
            ' The comparison is ordinal, so case matters and "red" over "Red" counts as a change.
            ' SetAutoLogout relies on exact matches against these colour names to alternate them.
            If String.Equals(_AutoLogoutForegroundColor, value, StringComparison.Ordinal) Then Return
            _AutoLogoutForegroundColor = value
            OnPropertyChanged(NameOf(AutoLogoutForegroundColor))
        End Set
    End Property

    Private _AutoLogoutBackgroundColor As String
    Public Property AutoLogoutBackgroundColor As String
        Get
            Return _AutoLogoutBackgroundColor
        End Get
        Set(value As String)
            If String.Equals(_AutoLogoutBackgroundColor, value, StringComparison.Ordinal) Then Return
            _AutoLogoutBackgroundColor = value
            OnPropertyChanged(NameOf(AutoLogoutBackgroundColor))
        End Set
    End Property

    Private _AutoLogoutText As String
    Public Property AutoLogoutText As String
        Get
            Return _AutoLogoutText
        End Get
        Set(value As String)
            If String.Equals(_AutoLogoutText, value, StringComparison.Ordinal) Then Return
            _AutoLogoutText = value
            OnPropertyChanged(NameOf(AutoLogoutText))
        End Set
    End Property

#Region "Caller Id"
    ''' <summary>
    ''' The caller ID values are only stored and announced here; none of the methods in this class
    ''' assign them.
    ''' </summary>
    Private _CallerIdName As String
    Public Property CallerIdName As String
        Get
            Return _CallerIdName
        End Get
        Set(value As String)
            If String.Equals(_CallerIdName, value, StringComparison.Ordinal) Then Return
            _CallerIdName = value
            OnPropertyChanged(NameOf(CallerIdName))
        End Set
    End Property

    Private _CallerIdTime As String
    Public Property CallerIdTime As String
        Get
            Return _CallerIdTime
        End Get
        Set(value As String)
            If String.Equals(_CallerIdTime, value, StringComparison.Ordinal) Then Return
            _CallerIdTime = value
            OnPropertyChanged(NameOf(CallerIdTime))
        End Set
    End Property

    Private _CallerIdPhone As String
    Public Property CallerIdPhone As String
        Get
            Return _CallerIdPhone
        End Get
        Set(value As String)
            If String.Equals(_CallerIdPhone, value, StringComparison.Ordinal) Then Return
            _CallerIdPhone = value
            OnPropertyChanged(NameOf(CallerIdPhone))
        End Set
    End Property


#End Region

    ''' <summary>
    ''' SetAutoLogout sets this to the remaining fraction of the interval times the screen width, or
    ''' to 0 when disabled.
    ''' </summary>
    Private _AutoLogoutWidth As Double
    Public Property AutoLogoutWidth As Double
        Get
            Return _AutoLogoutWidth
        End Get
        Set(value As Double)
            If _AutoLogoutWidth = value Then Return
            _AutoLogoutWidth = value
            OnPropertyChanged(NameOf(AutoLogoutWidth))
        End Set
    End Property


    ''' <summary>
    ''' NotificationInfo does not override Equals, so this compares references. Editing the current
    ''' instance's fields raises events on that instance only, while assigning a different instance
    ''' raises Notification here.
    ''' </summary>
    Private _Notification As NotificationInfo
    Public Property Notification As NotificationInfo
        Get
            Return _Notification
        End Get
        Set(value As NotificationInfo)
            If Object.Equals(_Notification, value) Then Return
            _Notification = value
            OnPropertyChanged(NameOf(Notification))
        End Set
    End Property

    ''' <summary>
    ''' Assigned by InitialSetup rather than the constructor, so it stays Nothing until InitialSetup
    ''' has run. Each rerun builds a new command, which raises a change because the reference
    ''' differs.
    ''' </summary>
    Private _MobileConnectionErrorTryAgain As ICommand
    Public Property MobileConnectionErrorTryAgain As ICommand
        Get
            Return _MobileConnectionErrorTryAgain
        End Get
        Set(value As ICommand)
            If Object.Equals(_MobileConnectionErrorTryAgain, value) Then Return
            _MobileConnectionErrorTryAgain = value
            OnPropertyChanged(NameOf(MobileConnectionErrorTryAgain))
        End Set
    End Property

    Private _MobileConnectionErrorExit As ICommand
    Public Property MobileConnectionErrorExit As ICommand
        Get
            Return _MobileConnectionErrorExit
        End Get
        Set(value As ICommand)
            If Object.Equals(_MobileConnectionErrorExit, value) Then Return
            _MobileConnectionErrorExit = value
            OnPropertyChanged(NameOf(MobileConnectionErrorExit))
        End Set
    End Property


    Private _MouseLeftButtonDownCommand As ICommand
    Public Property MouseLeftButtonDownCommand As ICommand
        Get
            Return _MouseLeftButtonDownCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_MouseLeftButtonDownCommand, value) Then Return
            _MouseLeftButtonDownCommand = value
            OnPropertyChanged(NameOf(MouseLeftButtonDownCommand))
        End Set
    End Property

    Private _TitleBarButtonCommand As ICommand
    Public Property TitleBarButtonCommand As ICommand
        Get
            Return _TitleBarButtonCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_TitleBarButtonCommand, value) Then Return
            _TitleBarButtonCommand = value
            OnPropertyChanged(NameOf(TitleBarButtonCommand))
        End Set
    End Property

    Private _HideProgramUpdateCommand As ICommand
    Public Property HideProgramUpdateCommand As ICommand
        Get
            Return _HideProgramUpdateCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_HideProgramUpdateCommand, value) Then Return
            _HideProgramUpdateCommand = value
            OnPropertyChanged(NameOf(HideProgramUpdateCommand))
        End Set
    End Property


    ''' <summary>
    ''' RefreshEmployeeMessagesButton sets this to one of two fixed path strings, depending on
    ''' whether the user has unread messages.
    ''' </summary>
    Private _MessagesButtonIcon As String
    Public Property MessagesButtonIcon As String
        Get
            Return _MessagesButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_MessagesButtonIcon, value, StringComparison.Ordinal) Then Return
            _MessagesButtonIcon = value
            OnPropertyChanged(NameOf(MessagesButtonIcon))
        End Set
    End Property

    Private _MessagesButtonForeground As String
    Public Property MessagesButtonForeground As String
        Get
            Return _MessagesButtonForeground
        End Get
        Set(value As String)
            If String.Equals(_MessagesButtonForeground, value, StringComparison.Ordinal) Then Return
            _MessagesButtonForeground = value
            OnPropertyChanged(NameOf(MessagesButtonForeground))
        End Set
    End Property

    ''' <summary>
    ''' Set from the AllowMessages flag of the current user's permission; only when it is True does
    ''' RefreshEmployeeMessagesButton query the unread count.
    ''' </summary>
    Private _MessagesButtonEnabled As Boolean
    Public Property MessagesButtonEnabled As Boolean
        Get
            Return _MessagesButtonEnabled
        End Get
        Set(value As Boolean)
            If _MessagesButtonEnabled = value Then Return
            _MessagesButtonEnabled = value
            OnPropertyChanged(NameOf(MessagesButtonEnabled))
        End Set
    End Property

    Private _XamarinLogoutCommand As ICommand
    Public Property XamarinLogoutCommand As ICommand
        Get
            Return _XamarinLogoutCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_XamarinLogoutCommand, value) Then Return
            _XamarinLogoutCommand = value
            OnPropertyChanged(NameOf(XamarinLogoutCommand))
        End Set
    End Property

    Private _HideNotificationCommand As ICommand
    Public Property HideNotificationCommand As ICommand
        Get
            Return _HideNotificationCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_HideNotificationCommand, value) Then Return
            _HideNotificationCommand = value
            OnPropertyChanged(NameOf(HideNotificationCommand))
        End Set
    End Property


#Region "Caller Id"
    Private _CallerIdModemCorrectionCommand As ICommand
    Public Property CallerIdModemCorrectionCommand As ICommand
        Get
            Return _CallerIdModemCorrectionCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_CallerIdModemCorrectionCommand, value) Then Return
            _CallerIdModemCorrectionCommand = value
            OnPropertyChanged(NameOf(CallerIdModemCorrectionCommand))
        End Set
    End Property

#End Region

    Private _UberEatsIconVisible As Boolean
    Public Property UberEatsIconVisible As Boolean
        Get
            Return _UberEatsIconVisible
        End Get
        Set(value As Boolean)
            If _UberEatsIconVisible = value Then Return
            _UberEatsIconVisible = value
            OnPropertyChanged(NameOf(UberEatsIconVisible))
        End Set
    End Property

    Private _UberEatsIconOpacity As Double
    Public Property UberEatsIconOpacity As Double
        Get
            Return _UberEatsIconOpacity
        End Get
        Set(value As Double)
            If _UberEatsIconOpacity = value Then Return
            _UberEatsIconOpacity = value
            OnPropertyChanged(NameOf(UberEatsIconOpacity))
        End Set
    End Property

    ''' <summary>
    ''' LoginScreenVisible is set before the Try, so the login screen is requested even if something
    ''' below throws. Any exception inside the Try is logged and stops the remaining steps.
    ''' Registrations after the failing line, the commands and InitialSetup are then skipped.
    ''' </summary>
    Public Sub New()
        LoginScreenVisible = True
        Try
            AndroidPosReleaseInfo = New AndroidPosReleaseInfo


            ' Starts the banner fully transparent with empty strings rather than Nothing, so
            ' bindings have values before any notification arrives.
            Notification = New NotificationInfo() With {.Background = "Transparent", .Opacity = 0, .IconData = String.Empty, .Message = String.Empty, .Title = String.Empty}

            ' Lets another component rerun InitialSetup after construction, which resets the
            ' auto-logout colours, the login screen and the connection-error commands.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, x) InitialSetup())

            ' The messenger holds Me weakly, so these registrations do not keep the view model
            ' alive. The Async Sub handlers let Send return once each reaches its first incomplete
            ' await. Each awaited method catches and logs its own exceptions.
            WeakReferenceMessenger.Default.Register(Of Logout)(Me,
                Async Sub(r, x)
                    Await Logout()
                End Sub)
            WeakReferenceMessenger.Default.Register(Of OrderTypeSelected)(Me,
                Async Sub(r, x)
                    Await OrderTypeSelected(x.OrderType)
                End Sub)


            WeakReferenceMessenger.Default.Register(Of ShowOrderEntryScreen)(Me, Sub(r, x) OrderEntryVisible = True)

            WeakReferenceMessenger.Default.Register(Of HideNewBarTabMessage)(Me, Sub(r, x) NewBarTabVisible = False)

            WeakReferenceMessenger.Default.Register(Of CustomerInfoContinueMessage)(Me,
                Async Sub(r, x)
                    Await CustomerInfoContinue(x)
                End Sub)

            WeakReferenceMessenger.Default.Register(Of NotificationMessageInfo)(Me, Sub(r, x) ShowNotification(x))

            ' UserLoggedIn sends MessengerEmployeeMessages itself, so this handler also refreshes
            ' the messages button during login.
            WeakReferenceMessenger.Default.Register(Of MessengerEmployeeMessages)(Me,
                Async Sub(r, x)
                    Await RefreshEmployeeMessagesButton()
                End Sub)

            TitleBarButtonCommand = New RelayCommand(Of String)(AddressOf TitleBarButtonClicked)

            ' The command parameter is ignored. This only shows the login screen and skips the
            ' other LoginShowHide steps, such as selecting the default login method.
            XamarinLogoutCommand = New RelayCommand(Of String)(Sub() SetLoginScreenVisible(True))


            ' VB relaxed delegate conversion lets a parameterless Sub serve as the Action(Of
            ' Object), so the parameter passed by the binding is dropped.
            MouseLeftButtonDownCommand = New RelayCommand(Of Object)(AddressOf MouseLeftButtonDownTitleBar)
            HideProgramUpdateCommand = New RelayCommand(Sub() AndroidPosReleaseInfo.UpdateAvailable = False)

            CallerIdModemCorrectionCommand = New RelayCommand(Of String)(AddressOf CallerIdModemCorrection)

            ' Clearing both groups of flags before InitialSetup leaves the login screen as the
            ' only screen requested at start.
            HideCenterScreens()
            HideMainScreens()
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This method can run more than once: from the constructor, and on each
    ''' ViewModelInitialSetupMessage. useDebugAutoLogout is a local switch that, together with an
    ''' attached debugger, replaces the configured interval with 50000.
    ''' </summary>
    Public Sub InitialSetup()
        Dim useDebugAutoLogout As Boolean = True
        Try
            MobileConnectionErrorTryAgain = New RelayCommand(Of String)(AddressOf MobileTryAgain)
            MobileConnectionErrorExit = New RelayCommand(Of String)(AddressOf MobileExit)
            AutoLogoutBackgroundColor = "Red"
            AutoLogoutForegroundColor = "White"
            AutoLogoutText = "20"
            SetLoginScreenVisible(True)
            AutoLogoutVisible = False
            SetTitleBar()
            ' Task.Run moves the awaited setting lookup onto the thread pool, so blocking on
            ' Result does not wait on a continuation queued to the calling thread's context. The
            ' call still blocks until the setting returns. A failure surfaces as an
            ' AggregateException caught below, which leaves AutoLogoutValue unchanged and skips
            ' the UberEats step.
            Dim autoLogoutInterval As Double = Task.Run(Async Function() Await GetNumericSetting("AutoLogoutInterval")).Result
            ' And evaluates both operands. The 50000 branch needs a debugger attached with the
            ' switch on; otherwise CInt converts the setting, so 90.0 becomes 90.
            AutoLogoutValue = If(Debugger.IsAttached And useDebugAutoLogout, 50000, CInt(autoLogoutInterval))
            If UberEatsSettings.UberEatsEnabled Then
                ' The resolved instance is discarded, so the call matters only for what resolving
                ' UberEatsViewModel does. GetRequiredService throws if the type is not registered.
                Ioc.Default.GetRequiredService(Of UberEatsViewModel)()
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Continue from the customer info screen in one of three ways. From the customer
    ''' account button, it only closes the panel. From the order entry screen, it updates the open
    ''' order's customer and pops the page. Otherwise it starts a new order with the customer, zone,
    ''' tax-exempt and loyalty values from the message. The last two paths both end by hiding
    ''' customer info, showing order entry and pushing the OrderEntry page.
    ''' </summary>
    Private Async Function CustomerInfoContinue(msg As CustomerInfoContinueMessage) As Task
        Try
            If msg.IsFromCustomerAccountButton Then
                CustomerInfoVisible = False
                Return
            End If
            Dim orderEntry As OrderEntryViewModel = Ioc.Default.GetRequiredService(Of OrderEntryViewModel)()
            If msg.CalledFromOrderEntryScreen Then
                Await orderEntry.UpdateCustomerId(msg.CustomerDetailsId, msg.DeliveryZoneId, msg.TaxExempt)
                WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
            Else
                ' New orders start with OrderId 0, one guest, no seating chart and StoreId "0",
                ' whereas the order-type paths pass an empty StoreId.
                Dim args As New StartOrderArgs With {
                    .OrderTypeId = msg.OrderTypeId,
                    .OrderId = 0,
                    .CustomerDetailsId = msg.CustomerDetailsId,
                    .DeliveryZoneId = msg.DeliveryZoneId,
                    .SeatingChartID = 0,
                    .GuestCount = 1,
                    .IsReorder = False,
                    .TaxExemptCustomer = msg.TaxExempt,
                    .LoyaltyCardId = msg.LoyaltyCardId,
                    .LoyaltyCardTrack = "",
                    .StoreId = CStr(0)
                }
                Await orderEntry.StartOrder(args, False)
            End If
            ' If UpdateCustomerId or StartOrder throws, these steps are skipped and the customer
            ' info panel stays open.
            CustomerInfoVisible = False
            OrderEntryVisible = True
            WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.OrderEntry})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' ConfigureAwait(False) lets the remainder run on any thread; nothing after the await touches
    ''' bindable state. Failures are logged and not rethrown, so callers cannot tell that setup
    ''' failed.
    ''' </summary>
    Public Async Function InitializeDataService() As Task
        Try
            Await Dataservice.InitialSetup(False).ConfigureAwait(False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Sub SetLoginScreenVisible(isVisible As Boolean)
        Try
            LoginScreenVisible = isVisible
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the login sequence in this order: translations, clearing the orders list's center
    ''' screens, resolving the current permission, hiding every screen, a database update check and
    ''' the UserLoggedInMessage broadcast. A user with no permissions stops there, with the login
    ''' number pad error shown and no action logged. Otherwise the login is recorded and buttons and
    ''' messages are refreshed. The login screen is then hidden, unless permissions were not set on
    ''' a tablet.
    ''' </summary>
    Public Async Function UserLoggedIn(user As User) As Task
        Try
            ' LanguageId is read with .Value, so a user without a language throws here; the Catch
            ' logs it and none of the later steps run.
            WeakReferenceMessenger.Default.Send(New UpdateTranslationsMessage With {.LanguageId = user.LanguageId.Value})
            WeakReferenceMessenger.Default.Send(New OrdersListHideCenterScreensMessage())
            ' If no entry in the full permissions list has that id, CurrentPermission becomes
            ' Nothing.
            user.CurrentPermission = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = user.CurrentPermissionId).FirstOrDefault()
            HideMainScreens()
            HideCenterScreens()
            WeakReferenceMessenger.Default.Send(New DatabaseUpdateCheckMessage())
            WeakReferenceMessenger.Default.Send(New UserLoggedInMessage With {.User = user})
            ' The early return leaves LoginScreenVisible unchanged, with the error text showing on
            ' the login number pad.
            If user.PermissionCount < 1 Then
                ServiceReferences.LoginRef().NumberPadLoginErrorVisible = True
                ServiceReferences.LoginRef().NumberPadLoginErrorText = TT_NOJOBSASSIGNED
                Return
            End If
            Await HttpClient.LogUserAction(user.UserId, 0, Enums.eUserAction.Login, MiscUtilities.GetPosStationId())
            WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())
            WeakReferenceMessenger.Default.Send(New MessengerEmployeeMessages())
            Dim permissionsSet As Boolean = Await SetUserPermissionsMainWindow()
            ' Both operands of And are evaluated. For example, permissions not set on a tablet
            ' keep the login screen up, while the same result on a non-tablet station still hides
            ' it.
            If Not permissionsSet And StartupParameters.IsTabletPos() Then
                SetLoginScreenVisible(True)
            Else
                SetLoginScreenVisible(False)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' RoomChargeVisible is cleared here and in HideMainScreens, so either call closes the room
    ''' charge panel.
    ''' </summary>
    Public Sub HideCenterScreens()
        Try
            NoSaleVisible = False
            PayoutVisible = False
            EmployeeMessagesVisible = False
            DeliveriesVisible = False
            GiftCardsVisible = False
            RoomChargeVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Covers the full-screen panels but not the login screen, the number pad or the auto-logout
    ''' bar. An exception in one setter skips the rest and leaves the later flags unchanged.
    ''' </summary>
    Public Sub HideMainScreens()
        Try
            SeatingChartVisible = False
            OrderEntryVisible = False
            NewBarTabVisible = False
            SettleVisible = False
            CustomerInfoVisible = False
            TimeClockVisible = False
            CreditCardsVisible = False
            ManagerVisible = False
            KeyboardVisible = False
            ScaleWeightVisible = False
            DateTimeSelectionVisible = False
            AgeVerificationVisible = False
            WebOrderStatusVisible = False
            RoomChargeVisible = False
            SubmitConfirmationVisible = False
            SmsEditorVisible = False
            UberEatsVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the time clock step lets the user continue past login. No current
    ''' permission gives False with nothing shown, and a time-clock-only permission opens the time
    ''' clock and gives False. GetOrdersMessage is sent when SetTimeClock returns True, and on
    ''' non-tablet stations whatever it returns.
    ''' </summary>
    Private Async Function SetUserPermissionsMainWindow() As Task(Of Boolean)
        Try
            If CurrentUser.CurrentPermission Is Nothing Then
                Return False
            End If
            If CurrentUser.CurrentPermission.TimeClockOnly Then
                Await ServiceReferences.TimeClockRef().SetUser()
                ServiceReferences.MainWindowRef().TimeClockVisible = True
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.TimeClock})
                Return False
            End If
            Dim timeClockSet As Boolean = Await SetTimeClock()
            If timeClockSet Or Not StartupParameters.IsTabletPos() Then
                WeakReferenceMessenger.Default.Send(New GetOrdersMessage())
            End If
            Return timeClockSet
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A user who is clocked in, or for whom the time clock is not mandatory, leaves the login
    ''' screen and goes straight into the permission's default order type if one exists. The method
    ''' then returns True, even when no order type matched. Every other user gets the time clock
    ''' page, and the method returns False.
    ''' </summary>
    Private Async Function SetTimeClock() As Task(Of Boolean)
        Try
            Dim isClockedIn As Boolean = Await HttpClient.UserIsClockedIn(CurrentUser.UserId)
            If isClockedIn Or Not CurrentUser.TimeClockMandatory Then
                Await LoginShowHide(False)
                ' When DefaultOrderTypeId is Nothing, the comparison yields Nothing, which If
                ' treats as False, so the .Value read below never runs on Nothing. A value of 0 or
                ' less also skips the branch.
                If CurrentUser.CurrentPermission.DefaultOrderTypeId > 0 Then
                    Dim defaultOrderType As OrderType = OrderTypes.Where(Function(x) x.OrderTypeId = CurrentUser.CurrentPermission.DefaultOrderTypeId.Value).FirstOrDefault()
                    If defaultOrderType IsNot Nothing Then
                        Await OrderTypeSelected(defaultOrderType)
                    End If
                End If
                Return True
            Else
                Await ServiceReferences.TimeClockRef().SetUser()
                ServiceReferences.MainWindowRef().TimeClockVisible = True
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.TimeClock})
                Return False
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' LoginShowHide(True) sets OrderEntryVisible False again, which is then a no-op because of the
    ''' setter's equality check.
    ''' </summary>
    Public Async Function Logout() As Task
        Try
            OrderEntryVisible = False
            Await LoginShowHide(True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Both directions hide the auto-logout bar. Only showing the login screen does the extra
    ''' reset: clear the pole display, select the default login method, hide the number pad error,
    ''' and close settle and order entry.
    ''' </summary>
    Public Async Function LoginShowHide(isVisible As Boolean) As Task
        Try
            SetLoginScreenVisible(isVisible)
            AutoLogoutVisible = False
            If isVisible Then
                PoleDisplayOutput("", "", True)
                Await ServiceReferences.LoginRef().SelectDefaultLoginMethod()
                ServiceReferences.LoginRef().NumberPadLoginErrorVisible = False
                SettleVisible = False
                OrderEntryVisible = False
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' This is called repeatedly as the auto-logout countdown runs, and relationToScreen is the
    ''' fraction of the interval left. For example, "10" of 20 gives 0.5: the bar shows, because 0.5
    ''' is below 0.7, and on a 1920-wide screen it becomes 960 wide. "14" of 20 gives 0.7, which is
    ''' not below 0.7, so the bar stays hidden. An interval of 0 or less keeps the fraction at 0 and
    ''' hides the bar.
    ''' </summary>
    Public Sub SetAutoLogout(secondsRemaining As String, backgroundColor As String, disabled As Boolean, autoLogoutInterval As Integer, screenWidth As Double)
        Try
            Dim newAutoLogoutWidth As Double
            Dim relationToScreen As Double = 0
            ' The conversion runs only for a positive interval. A non-numeric string then throws
            ' before AutoLogoutText is set, and the Catch logs it with no property changed.
            If autoLogoutInterval > 0 Then relationToScreen = CType(secondsRemaining, Double) / autoLogoutInterval
            AutoLogoutText = secondsRemaining
            AutoLogoutVisible = relationToScreen < 0.7
            If autoLogoutInterval <= 0 Then
                AutoLogoutVisible = False
            End If

            ' For Red, DarkGoldenrod and Green, the colours alternate on each call so the bar
            ' blinks. The background flips between that colour and White, and the foreground is
            ' chosen from the new background. For example, a Red background becomes White, so the
            ' foreground becomes Red, and the next call reverses it. Any other colour is used as
            ' given, with White text.
            If backgroundColor = "Red" Then
                AutoLogoutBackgroundColor = If(AutoLogoutBackgroundColor = "Red", "White", "Red")
                AutoLogoutForegroundColor = If(AutoLogoutBackgroundColor = "Red", "White", "Red")
            ElseIf backgroundColor = "DarkGoldenrod" Then
                AutoLogoutBackgroundColor = If(AutoLogoutBackgroundColor = "DarkGoldenrod", "White", "DarkGoldenrod")
                AutoLogoutForegroundColor = If(AutoLogoutBackgroundColor = "DarkGoldenrod", "White", "DarkGoldenrod")
            ElseIf backgroundColor = "Green" Then
                AutoLogoutBackgroundColor = If(AutoLogoutBackgroundColor = "Green", "White", "Green")
                AutoLogoutForegroundColor = If(AutoLogoutBackgroundColor = "Green", "White", "Green")
            Else
                AutoLogoutBackgroundColor = backgroundColor
                AutoLogoutForegroundColor = "White"
            End If

            ' When disabled, the width is 0, while visibility still follows the fraction.
            If disabled Then
                newAutoLogoutWidth = 0
            Else
                newAutoLogoutWidth = (relationToScreen * screenWidth)
            End If

            AutoLogoutWidth = newAutoLogoutWidth
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Any exception that GetTitleBar throws synchronously is logged; its return value is not used.
    ''' </summary>
    Public Sub SetTitleBar()
        Try
            Dataservice.HttpClient.GetTitleBar()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' useXamarin is a local set to True, so every call hands off to OrderTypeSelectedXamarin and
    ''' returns. The steps after the Return differ from that method only in hiding the center
    ''' screens first, and in opening customer info through CustomerInfoVisible instead of a page
    ''' push.
    ''' </summary>
    Public Async Function OrderTypeSelected(orderType As OrderType) As Task
        Dim useXamarin As Boolean = True
        Try
            If Debugger.IsAttached Or useXamarin Then
                Await OrderTypeSelectedXamarin(orderType)
                Return
            End If
            HideCenterScreens()
            If orderType.ShowRooms Then
                Await Ioc.Default.GetRequiredService(Of SeatingChartXamarinViewModel)().SetPermissionAndLoadRoom(orderType.OrderTypeId, False, SeatingChartCallingFunction.NewOrder)
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.SeatingChart})
            ElseIf orderType.ShowCustomerInfo Then
                ServiceReferences.CustomerInfoRef().ResetFields()
                WeakReferenceMessenger.Default.Send(New CustomerInfoSetOrderTypeId With {.orderTypeId = orderType.OrderTypeId})
                CustomerInfoVisible = True
            Else
                Dim args As New StartOrderArgs With {
                    .OrderTypeId = orderType.OrderTypeId,
                    .OrderId = 0,
                    .CustomerDetailsId = 0,
                    .DeliveryZoneId = 0,
                    .SeatingChartID = 0,
                    .GuestCount = 1,
                    .IsReorder = False,
                    .TaxExemptCustomer = False,
                    .LoyaltyCardId = 0,
                    .StoreId = String.Empty
                }
                Await Ioc.Default.GetRequiredService(Of OrderEntryViewModel)().StartOrder(args, False)
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.OrderEntry})
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Chooses how to start from the order type's flags, checked in order: rooms first, then
    ''' customer info, otherwise a new order at once. An order type with both flags therefore goes
    ''' to the seating chart.
    ''' </summary>
    Public Async Function OrderTypeSelectedXamarin(orderType As OrderType) As Task
        Try
            If orderType.ShowRooms Then
                ' The seating chart view model is loaded for this order type and awaited before
                ' its page is pushed.
                Await Ioc.Default.GetRequiredService(Of SeatingChartXamarinViewModel)().SetPermissionAndLoadRoom(orderType.OrderTypeId, False, SeatingChartCallingFunction.NewOrder)
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.SeatingChart})
            ElseIf orderType.ShowCustomerInfo Then
                ServiceReferences.CustomerInfoRef().ResetFields()
                ' ResetFields and the order type id go out before the page push, so the customer
                ' info screen is cleared and given its order type before it appears.
                WeakReferenceMessenger.Default.Send(New CustomerInfoSetOrderTypeId With {.orderTypeId = orderType.OrderTypeId})
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CustomerInfo})
            Else
                Dim args As New StartOrderArgs With {
                    .OrderTypeId = orderType.OrderTypeId,
                    .OrderId = 0,
                    .CustomerDetailsId = 0,
                    .DeliveryZoneId = 0,
                    .SeatingChartID = 0,
                    .GuestCount = 1,
                    .IsReorder = False,
                    .TaxExemptCustomer = False,
                    .LoyaltyCardId = 0,
                    .StoreId = String.Empty
                }
                ' StartOrder is awaited before the OrderEntry page push; if it throws, no page is
                ' pushed and the error is logged.
                Await Ioc.Default.GetRequiredService(Of OrderEntryViewModel)().StartOrder(args, False)
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.OrderEntry})
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Sends ServiceCheck and returns; what a retry does is up to that message's recipients.
    ''' </summary>
    Private Sub MobileTryAgain()
        Try
            WeakReferenceMessenger.Default.Send(New ServiceCheck)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MobileExit()
        Try
            ' Kill ends the process at once, without running the application's normal shutdown.
            Process.GetCurrentProcess.Kill()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MessagesButtonEnabled is False when the permission is missing (DefaultIfEmpty) or its
    ''' AllowMessages is Nothing (GetValueOrDefault). Only an enabled button triggers the unread
    ''' count request. A count above 0 selects the first icon in Yellow; otherwise the second icon
    ''' is used in the theme's title bar colour, which also applies when the button is disabled.
    ''' </summary>
    Private Async Function RefreshEmployeeMessagesButton() As Task
        Try
            MessagesButtonEnabled = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUser.CurrentPermissionId).Select(Function(x) x.AllowMessages.GetValueOrDefault()).DefaultIfEmpty(False).FirstOrDefault()
            If MessagesButtonEnabled Then
                Dim unreadCount As Integer = Await HttpClient.UnreadMessagesCount(CurrentUser.UserId)
                If unreadCount > 0 Then
                    MessagesButtonIcon = "F1 M 15.144,22.4067L 4.37467,13.7427L 4.376,13.7427L 4.152,13.5627L 4.152,12.6866C 4.152,11.9907 4.716,11.4266 5.412,11.4266L 24.852,11.4266C 25.548,11.4266 26.112,11.9907 26.112,12.6866L 26.112,13.5627L 25.8893,13.7427M 30.168,12.2307C 30.144,11.9186 29.988,11.6187 29.724,11.4026L 15.912,0.278687C 15.684,0.0933228 15.408,0 15.1333,0C 14.8587,0 14.5867,0.0933228 14.364,0.278687L 0.54,11.4026C 0.264,11.6187 0.12,11.9307 0.084,12.2427C 0.036,12.4227 0,12.6027 0,12.7947L 0,13.7427L 0,25.5267C 0,25.7307 0.048,25.9227 0.096,26.1147L 6.18,21.5547C 6.552,21.2787 7.092,21.3506 7.368,21.7347C 7.644,22.1067 7.572,22.6467 7.2,22.9227L 1.248,27.3747C 1.476,27.4706 1.74,27.5306 2.004,27.5306L 28.26,27.5306C 28.524,27.5306 28.788,27.4706 29.016,27.3747L 23.0627,22.9227C 22.692,22.6467 22.62,22.1067 22.8947,21.7347C 23.184,21.3627 23.712,21.2787 24.084,21.5547L 30.168,26.1147C 30.216,25.9227 30.264,25.7307 30.264,25.5267L 30.264,13.7427L 30.264,12.7947C 30.264,12.6027 30.228,12.4106 30.168,12.2307 Z "
                    MessagesButtonForeground = "Yellow"
                Else
                    MessagesButtonIcon = "F1 M 22.2733,13.6795L 16.993,18.6893L 11.8087,13.7758L 1.8721,23.94L 32.162,23.94L 22.2733,13.6795 Z M 2.40015,0L 16.993,13.9203L 31.5859,0L 2.40015,0 Z M 24.1455,11.8972L 34.0341,22.1577L 34.0341,2.55191L 24.1455,11.8972 Z M 0,22.1577L 9.93661,11.9453L 0,2.55191L 0,22.1577 Z "
                    MessagesButtonForeground = AppTheme.TitleBarForeground
                End If
            Else
                MessagesButtonIcon = "F1 M 22.2733,13.6795L 16.993,18.6893L 11.8087,13.7758L 1.8721,23.94L 32.162,23.94L 22.2733,13.6795 Z M 2.40015,0L 16.993,13.9203L 31.5859,0L 2.40015,0 Z M 24.1455,11.8972L 34.0341,22.1577L 34.0341,2.55191L 24.1455,11.8972 Z M 0,22.1577L 9.93661,11.9453L 0,2.55191L 0,22.1577 Z "
                MessagesButtonForeground = AppTheme.TitleBarForeground
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Sub TitleBarButtonClicked(buttonId As String)
        Try
            ' ToLower makes ids case-insensitive, so "Power" matches "power". A Nothing id throws
            ' and is logged, and an unknown id does nothing. Most cases forward a
            ' MessengerTitleBar or other message, while editmode and sms act here directly.
            Select Case buttonId.ToLower
                Case "power"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.xamarin})
                Case "theme"
                    WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = StandardMessages.LazyLoadWindowType.Theme})
                    ThemeVisible = True
                Case "databaseupdate"
                    WeakReferenceMessenger.Default.Send(New DatabaseUpdateMessage())
                Case "closeprogram"
                Case "maximizerestore"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.MaximizeRestore})
                Case "minimize"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.Minimize})
                Case "mouseleftbuttondown"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.MouseLeftButtonDown})
                Case "databasesettings"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.DatabaseSettings})
                Case "backoffice"
                    WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.BackOffice})
                Case "editmode"
                    ' Toggles a flag held by Dataservice; nothing here raises a change
                    ' notification for it.
                    Dataservice.IsEditMode = Not Dataservice.IsEditMode
                Case "help"
                    WeakReferenceMessenger.Default.Send(Of ShowHelpMessage)(New ShowHelpMessage)
                Case "employeemessages"
                    WeakReferenceMessenger.Default.Send(Of LormeTia.ShowEmployeeMessages)(New ShowEmployeeMessages)
                Case "sms"
                    ' StartOver("") resets the editor before MainWindowRef shows it.
                    SmsEditorRef.StartOver("")
                    MainWindowRef.SmsEditorVisible = True
                Case "screencapture"
                    ScreenCapture()
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the same MessengerTitleBar message as the "mouseleftbuttondown" case of
    ''' TitleBarButtonClicked.
    ''' </summary>
    Private Sub MouseLeftButtonDownTitleBar()
        Try
            WeakReferenceMessenger.Default.Send(New MessengerTitleBar With {.MessageType = eMessengerTitleBar.MouseLeftButtonDown})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SetFrontSplashVisibility()

    End Sub

#Region "Callerid"
    Private Sub CallerIdModemCorrection()
    End Sub

#End Region

    ''' <summary>
    ''' Call this after Dataservice.DebugLogEnabled changes; raising the notification makes bindings
    ''' re-read the computed DebugLogEnabled property.
    ''' </summary>
    Public Sub SetDebugLogEnabled()
        Try
            OnPropertyChanged(NameOf(DebugLogEnabled))

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub ScreenCapture()

    End Sub

End Class
