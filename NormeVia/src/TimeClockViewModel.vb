' Backs the time clock screen: bindable state for the view, settings fields that steer its
' decisions, commands for its buttons, and helpers that switch screens or return to login. Every
' property setter compares the new value with the stored one and raises PropertyChanged only on a
' real change, so the view sees transitions, not repeated assignments. The constructor gives safe
' defaults and shows only the current-status panel. It then waits for a
' ViewModelInitialSetupMessage to run InitialSetup, so data loading happens after construction and
' not inside it. Button presses reach async handlers through RelayCommand, which converts the
' command parameter first.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Partial Public Class TimeClockViewModel : Inherits BaseViewModel

    ''' <summary>
    ''' Plain settings fields with no change notification, so the view cannot bind to them. They
    ''' only steer decisions in code; in this file only assignCashDrawers is read, by
    ''' ShowCashDrawerSelect.
    ''' </summary>
    Private autoPopulateCashTipsField As Boolean
    Private serverBanking As Boolean
    Private driverBanking As Boolean
    Private printClockOutBankReport As Boolean
    Private printClockInConfirmation As Boolean
    Private printClockOutConfirmation As Boolean
    Private assignCashDrawers As Boolean

    Private businessWeekStartDay As Integer

    Private overtimeHours1 As Double
    Private overtimeHoursRate1 As Double
    Private overtimeHours2 As Double
    Private overtimeHoursRate2 As Double

    Private preventOpenOrdersClockOut As Boolean
    Private timeClockTipsDeclarationPercentage As Double


    Private breaksEnabled As Boolean
    Private deductBreaks As Boolean

    ''' <summary>
    ''' Backing stores for the bindable properties below. Assign through the properties rather than
    ''' these fields, or the view gets no PropertyChanged and shows stale values.
    ''' </summary>
    Private _PermissionSelectedCommand As ICommand
    Private _MainButtonClickedCommand As ICommand
    Private _CashGratuityDeclarationNumberPadButtonCommand As ICommand
    Private _CurrentUserTimeSheet As TimeSheet
    Private _PermissionMapListCurrentUser As ObservableCollection(Of PermissionMapping)
    Private _CashGratuityDeclarationVisible As Boolean
    Private _CashGratuityDeclarationErrorVisible As Boolean
    Private _ClockOutMessageVisible As Boolean
    Private _PermissionSelectVisible As Boolean
    Private _CurrentStatusVisible As Boolean
    Private _ReportVisible As Boolean
    Private _ScheduleVisible As Boolean
    Private _CashDrawersVisible As Boolean
    Private _BankReportVisible As Boolean
    Private _TimeCardVisible As Boolean
    Private _NonCashGratuitiesVisible As Boolean
    Private _DriverReportVisible As Boolean
    Private _DriverReportButtonVisible As Boolean
    Private _CashDrawersButtonVisible As Boolean
    Private _BankReportButtonVisible As Boolean
    Private _TimeClockDisplayTipsDeclarationSummary As Boolean
    Private _TimeClockEnforceMinimumCashTipsDeclaration As Boolean
    Private _ClockInOutButtonEnabled As Boolean
    Private _StartBreakButtonVisible As Boolean
    Private _EndBreakButtonVisible As Boolean
    Private _PermissionMapCountCurrentUser As Integer
    Private _ClockOutMessageText As String
    Private _ClockInOutButtonIcon As String
    Private _ClockInOutButtonText As String
    Private _StatusIsClockedInText As String
    Private _StatusClockedInTimeText As String
    Private _StatusClockedInCashDrawerText As String
    Private _StatusIsClockedInUserName As String
    Private _CashGratuityDeclarationText As String
    Private _TimeCardReportText As String
    Private _ReportHeaderText As String

#Region "Public Properties"

    ''' <summary>
    ''' Command properties compare with Object.Equals, which allows Nothing on either side. Clearing
    ''' a command that is already Nothing raises nothing. Assigning a different instance raises
    ''' PropertyChanged so the button rebinds.
    ''' </summary>
    Public Property PermissionSelectedCommand As ICommand
        Get
            Return _PermissionSelectedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_PermissionSelectedCommand, value) Then Return
            _PermissionSelectedCommand = value
            OnPropertyChanged(NameOf(PermissionSelectedCommand))
        End Set
    End Property

    Public Property MainButtonClickedCommand As ICommand
        Get
            Return _MainButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_MainButtonClickedCommand, value) Then Return
            _MainButtonClickedCommand = value
            OnPropertyChanged(NameOf(MainButtonClickedCommand))
        End Set
    End Property

    Public Property CashGratuityDeclarationNumberPadButtonCommand As ICommand
        Get
            Return _CashGratuityDeclarationNumberPadButtonCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_CashGratuityDeclarationNumberPadButtonCommand, value) Then Return
            _CashGratuityDeclarationNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(CashGratuityDeclarationNumberPadButtonCommand))
        End Set
    End Property

    ''' <summary>
    ''' Whether a different TimeSheet instance counts as a change depends on TimeSheet's own Equals.
    ''' If it reports equal, the old instance is kept and no event is raised.
    ''' </summary>
    Public Property CurrentUserTimeSheet As TimeSheet
        Get
            Return _CurrentUserTimeSheet
        End Get
        Set(value As TimeSheet)
            If Object.Equals(_CurrentUserTimeSheet, value) Then Return
            _CurrentUserTimeSheet = value
            OnPropertyChanged(NameOf(CurrentUserTimeSheet))
        End Set
    End Property

    ''' <summary>
    ''' Replacing the whole collection raises PropertyChanged here. Adding or removing items instead
    ''' relies on the collection's own CollectionChanged and never passes through this setter.
    ''' </summary>
    Public Property PermissionMapListCurrentUser As ObservableCollection(Of PermissionMapping)
        Get
            Return _PermissionMapListCurrentUser
        End Get
        Set(value As ObservableCollection(Of PermissionMapping))
            If Object.Equals(_PermissionMapListCurrentUser, value) Then Return
            _PermissionMapListCurrentUser = value
            OnPropertyChanged(NameOf(PermissionMapListCurrentUser))
        End Set
    End Property

    ''' <summary>
    ''' Visibility flags compare with =, so setting the current value again is a no-op. Several of
    ''' these can be True at once unless the caller first clears them, as the constructor does
    ''' through HideAllScreens.
    ''' </summary>
    Public Property CashGratuityDeclarationVisible As Boolean
        Get
            Return _CashGratuityDeclarationVisible
        End Get
        Set(value As Boolean)
            If _CashGratuityDeclarationVisible = value Then Return
            _CashGratuityDeclarationVisible = value
            OnPropertyChanged(NameOf(CashGratuityDeclarationVisible))
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from CashGratuityDeclarationVisible, so the declaration panel and its error
    ''' message are shown and hidden independently.
    ''' </summary>
    Public Property CashGratuityDeclarationErrorVisible As Boolean
        Get
            Return _CashGratuityDeclarationErrorVisible
        End Get
        Set(value As Boolean)
            If _CashGratuityDeclarationErrorVisible = value Then Return
            _CashGratuityDeclarationErrorVisible = value
            OnPropertyChanged(NameOf(CashGratuityDeclarationErrorVisible))
        End Set
    End Property

    Public Property ClockOutMessageVisible As Boolean
        Get
            Return _ClockOutMessageVisible
        End Get
        Set(value As Boolean)
            If _ClockOutMessageVisible = value Then Return
            _ClockOutMessageVisible = value
            OnPropertyChanged(NameOf(ClockOutMessageVisible))
        End Set
    End Property

    Public Property PermissionSelectVisible As Boolean
        Get
            Return _PermissionSelectVisible
        End Get
        Set(value As Boolean)
            If _PermissionSelectVisible = value Then Return
            _PermissionSelectVisible = value
            OnPropertyChanged(NameOf(PermissionSelectVisible))
        End Set
    End Property

    Public Property CurrentStatusVisible As Boolean
        Get
            Return _CurrentStatusVisible
        End Get
        Set(value As Boolean)
            If _CurrentStatusVisible = value Then Return
            _CurrentStatusVisible = value
            OnPropertyChanged(NameOf(CurrentStatusVisible))
        End Set
    End Property

    Public Property ReportVisible As Boolean
        Get
            Return _ReportVisible
        End Get
        Set(value As Boolean)
            If _ReportVisible = value Then Return
            _ReportVisible = value
            OnPropertyChanged(NameOf(ReportVisible))
        End Set
    End Property

    Public Property ScheduleVisible As Boolean
        Get
            Return _ScheduleVisible
        End Get
        Set(value As Boolean)
            If _ScheduleVisible = value Then Return
            _ScheduleVisible = value
            OnPropertyChanged(NameOf(ScheduleVisible))
        End Set
    End Property

    Public Property CashDrawersVisible As Boolean
        Get
            Return _CashDrawersVisible
        End Get
        Set(value As Boolean)
            If _CashDrawersVisible = value Then Return
            _CashDrawersVisible = value
            OnPropertyChanged(NameOf(CashDrawersVisible))
        End Set
    End Property

    Public Property BankReportVisible As Boolean
        Get
            Return _BankReportVisible
        End Get
        Set(value As Boolean)
            If _BankReportVisible = value Then Return
            _BankReportVisible = value
            OnPropertyChanged(NameOf(BankReportVisible))
        End Set
    End Property

    Public Property TimeCardVisible As Boolean
        Get
            Return _TimeCardVisible
        End Get
        Set(value As Boolean)
            If _TimeCardVisible = value Then Return
            _TimeCardVisible = value
            OnPropertyChanged(NameOf(TimeCardVisible))
        End Set
    End Property

    Public Property NonCashGratuitiesVisible As Boolean
        Get
            Return _NonCashGratuitiesVisible
        End Get
        Set(value As Boolean)
            If _NonCashGratuitiesVisible = value Then Return
            _NonCashGratuitiesVisible = value
            OnPropertyChanged(NameOf(NonCashGratuitiesVisible))
        End Set
    End Property

    Public Property DriverReportVisible As Boolean
        Get
            Return _DriverReportVisible
        End Get
        Set(value As Boolean)
            If _DriverReportVisible = value Then Return
            _DriverReportVisible = value
            OnPropertyChanged(NameOf(DriverReportVisible))
        End Set
    End Property

    Public Property DriverReportButtonVisible As Boolean
        Get
            Return _DriverReportButtonVisible
        End Get
        Set(value As Boolean)
            If _DriverReportButtonVisible = value Then Return
            _DriverReportButtonVisible = value
            OnPropertyChanged(NameOf(DriverReportButtonVisible))
        End Set
    End Property

    Public Property CashDrawersButtonVisible As Boolean
        Get
            Return _CashDrawersButtonVisible
        End Get
        Set(value As Boolean)
            If _CashDrawersButtonVisible = value Then Return
            _CashDrawersButtonVisible = value
            OnPropertyChanged(NameOf(CashDrawersButtonVisible))
        End Set
    End Property

    Public Property BankReportButtonVisible As Boolean
        Get
            Return _BankReportButtonVisible
        End Get
        Set(value As Boolean)
            If _BankReportButtonVisible = value Then Return
            _BankReportButtonVisible = value
            OnPropertyChanged(NameOf(BankReportButtonVisible))
        End Set
    End Property

    Public Property TimeClockDisplayTipsDeclarationSummary As Boolean
        Get
            Return _TimeClockDisplayTipsDeclarationSummary
        End Get
        Set(value As Boolean)
            If _TimeClockDisplayTipsDeclarationSummary = value Then Return
            _TimeClockDisplayTipsDeclarationSummary = value
            OnPropertyChanged(NameOf(TimeClockDisplayTipsDeclarationSummary))
        End Set
    End Property

    Public Property TimeClockEnforceMinimumCashTipsDeclaration As Boolean
        Get
            Return _TimeClockEnforceMinimumCashTipsDeclaration
        End Get
        Set(value As Boolean)
            If _TimeClockEnforceMinimumCashTipsDeclaration = value Then Return
            _TimeClockEnforceMinimumCashTipsDeclaration = value
            OnPropertyChanged(NameOf(TimeClockEnforceMinimumCashTipsDeclaration))
        End Set
    End Property

    ''' <summary>
    ''' Enabling is separate from visibility. The clock in/out button can stay on screen while its
    ''' command cannot be pressed through the bound enabled state.
    ''' </summary>
    Public Property ClockInOutButtonEnabled As Boolean
        Get
            Return _ClockInOutButtonEnabled
        End Get
        Set(value As Boolean)
            If _ClockInOutButtonEnabled = value Then Return
            _ClockInOutButtonEnabled = value
            OnPropertyChanged(NameOf(ClockInOutButtonEnabled))
        End Set
    End Property

    ''' <summary>
    ''' The start-break and end-break flags are independent Booleans. Nothing here keeps them
    ''' mutually exclusive; whoever sets one decides the other.
    ''' </summary>
    Public Property StartBreakButtonVisible As Boolean
        Get
            Return _StartBreakButtonVisible
        End Get
        Set(value As Boolean)
            If _StartBreakButtonVisible = value Then Return
            _StartBreakButtonVisible = value
            OnPropertyChanged(NameOf(StartBreakButtonVisible))
        End Set
    End Property

    Public Property EndBreakButtonVisible As Boolean
        Get
            Return _EndBreakButtonVisible
        End Get
        Set(value As Boolean)
            If _EndBreakButtonVisible = value Then Return
            _EndBreakButtonVisible = value
            OnPropertyChanged(NameOf(EndBreakButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' A plain stored number, not computed from PermissionMapListCurrentUser. Code that changes the
    ''' list must also update this count, or bindings on it drift from the list.
    ''' </summary>
    Public Property PermissionMapCountCurrentUser As Integer
        Get
            Return _PermissionMapCountCurrentUser
        End Get
        Set(value As Integer)
            If _PermissionMapCountCurrentUser = value Then Return
            _PermissionMapCountCurrentUser = value
            OnPropertyChanged(NameOf(PermissionMapCountCurrentUser))
        End Set
    End Property


#End Region

#Region "Bindable Properties"

#Region "Strings"

    ''' <summary>
    ''' String setters compare ordinally: exact character match, so case changes and
    ''' culture-equivalent forms count as changes. Nothing and "" are not equal, so moving from one
    ''' to the other raises PropertyChanged.
    ''' </summary>
    Public Property ClockOutMessageText As String
        Get
            Return _ClockOutMessageText
        End Get
        Set(value As String)
            If String.Equals(_ClockOutMessageText, value, StringComparison.Ordinal) Then Return
            _ClockOutMessageText = value
            OnPropertyChanged(NameOf(ClockOutMessageText))
        End Set
    End Property


    ''' <summary>
    ''' Icon and text are separate properties, so switching the button between clock-in and
    ''' clock-out means setting both.
    ''' </summary>
    Public Property ClockInOutButtonIcon As String
        Get
            Return _ClockInOutButtonIcon
        End Get
        Set(value As String)
            If String.Equals(_ClockInOutButtonIcon, value, StringComparison.Ordinal) Then Return
            _ClockInOutButtonIcon = value
            OnPropertyChanged(NameOf(ClockInOutButtonIcon))
        End Set
    End Property

    Public Property ClockInOutButtonText As String
        Get
            Return _ClockInOutButtonText
        End Get
        Set(value As String)
            If String.Equals(_ClockInOutButtonText, value, StringComparison.Ordinal) Then Return
            _ClockInOutButtonText = value
            OnPropertyChanged(NameOf(ClockInOutButtonText))
        End Set
    End Property

    Public Property StatusIsClockedInText As String
        Get
            Return _StatusIsClockedInText
        End Get
        Set(value As String)
            If String.Equals(_StatusIsClockedInText, value, StringComparison.Ordinal) Then Return
            _StatusIsClockedInText = value
            OnPropertyChanged(NameOf(StatusIsClockedInText))
        End Set
    End Property

    Public Property StatusClockedInTimeText As String
        Get
            Return _StatusClockedInTimeText
        End Get
        Set(value As String)
            If String.Equals(_StatusClockedInTimeText, value, StringComparison.Ordinal) Then Return
            _StatusClockedInTimeText = value
            OnPropertyChanged(NameOf(StatusClockedInTimeText))
        End Set
    End Property

    Public Property StatusClockedInCashDrawerText As String
        Get
            Return _StatusClockedInCashDrawerText
        End Get
        Set(value As String)
            If String.Equals(_StatusClockedInCashDrawerText, value, StringComparison.Ordinal) Then Return
            _StatusClockedInCashDrawerText = value
            OnPropertyChanged(NameOf(StatusClockedInCashDrawerText))
        End Set
    End Property

    Public Property StatusIsClockedInUserName As String
        Get
            Return _StatusIsClockedInUserName
        End Get
        Set(value As String)
            If String.Equals(_StatusIsClockedInUserName, value, StringComparison.Ordinal) Then Return
            _StatusIsClockedInUserName = value
            OnPropertyChanged(NameOf(StatusIsClockedInUserName))
        End Set
    End Property

    ''' <summary>
    ''' Holds the typed declaration amount as text, so digits can be appended from number pad
    ''' presses before any parsing.
    ''' </summary>
    Public Property CashGratuityDeclarationText As String
        Get
            Return _CashGratuityDeclarationText
        End Get
        Set(value As String)
            If String.Equals(_CashGratuityDeclarationText, value, StringComparison.Ordinal) Then Return
            _CashGratuityDeclarationText = value
            OnPropertyChanged(NameOf(CashGratuityDeclarationText))
        End Set
    End Property

    Public Property TimeCardReportText As String
        Get
            Return _TimeCardReportText
        End Get
        Set(value As String)
            If String.Equals(_TimeCardReportText, value, StringComparison.Ordinal) Then Return
            _TimeCardReportText = value
            OnPropertyChanged(NameOf(TimeCardReportText))
        End Set
    End Property

    ''' <summary>
    ''' Starts as "TIME CARD" from the constructor. Any other header must be set here explicitly.
    ''' </summary>
    Public Property ReportHeaderText As String
        Get
            Return _ReportHeaderText
        End Get
        Set(value As String)
            If String.Equals(_ReportHeaderText, value, StringComparison.Ordinal) Then Return
            _ReportHeaderText = value
            OnPropertyChanged(NameOf(ReportHeaderText))
        End Set
    End Property


#End Region

#End Region

    ''' <summary>
    ''' Does no data loading itself. It leaves every object property non-Nothing where possible,
    ''' wires the commands, and defers loading to the setup message.
    ''' </summary>
    Public Sub New()

        ' Created before the Try block, so CurrentUserTimeSheet is never Nothing for bindings,
        ' even if a later step throws.
        CurrentUserTimeSheet = New TimeSheet

        Try
            ' Data loading waits for a ViewModelInitialSetupMessage instead of running in the
            ' constructor. The messenger holds this recipient weakly, so the registration alone
            ' does not keep the view model alive. Registering the same recipient twice for this
            ' message type throws, so this must run once per instance. Because the handler is an
            ' Async Sub, the sender is not made to wait for InitialSetup to finish.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                            Await InitialSetup()
                                                                                        End Sub)

            ' Until this line runs the list is Nothing. If the messenger registration above
            ' throws, it stays Nothing, along with the three commands.
            PermissionMapListCurrentUser = New ObservableCollection(Of PermissionMapping)
            ' The button parameter arrives as Object and is converted with CInt. Numeric values
            ' and numeric strings such as "3" become 3; anything else throws inside the Async Sub.
            ' That exception surfaces on the dispatcher, not in this constructor's Try.
            PermissionSelectedCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                        Await PermissionButtonClicked(CInt(x))
                                                                    End Sub)

            ' The string parameter goes to MainButtonClicked unchanged, so the view's parameter
            ' text must match whatever MainButtonClicked tests for.
            MainButtonClickedCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                       Await MainButtonClicked(x)
                                                                   End Sub)

            ' Number pad keys bind a digit string, converted with CInt, so "7" becomes 7. Because
            ' RelayCommand gets no CanExecute delegate, every key stays enabled.
            CashGratuityDeclarationNumberPadButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                                            Await CashGratuityDeclarationNumberPadButtonClicked(CInt(x))
                                                                                        End Sub)

            ' Order matters: HideAllScreens clears every panel first, then the status panel is
            ' switched on. Reversing the two lines would hide the status panel too, leaving a
            ' blank screen.
            HideAllScreens()
            CurrentStatusVisible = True

            ReportHeaderText = "TIME CARD"

            Dim result = Task.Run(Of Boolean)(Async Function()
                                                  Return True
                                              End Function).Result

        Catch ex As Exception
            ' Exceptions are logged and swallowed so construction never fails. The instance may
            ' then be only partly wired, for example without commands when the registration line
            ' threw.
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Shows the login screen on the shared MainWindowViewModel first, then broadcasts
    ''' XamarinPopToRootMessage to any registered recipient. If the service is not registered,
    ''' GetRequiredService throws. The error is logged and the message is not sent.
    ''' </summary>
    Private Sub XamarinLogout()
        Try
            Ioc.Default.GetRequiredService(Of MainWindowViewModel)().SetLoginScreenVisible(True)
            WeakReferenceMessenger.Default.Send(Of XamarinPopToRootMessage)(New XamarinPopToRootMessage)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the cash drawer panel only when the assignCashDrawers setting is on and the
    ''' permission allows settling cash. Otherwise the current screen stays as it is. AndAlso
    ''' short-circuits, so the permission lookup is skipped when the setting is off.
    ''' </summary>
    Private Sub ShowCashDrawerSelect(permissionMapId As Integer)
        Try
            If Me.assignCashDrawers = True AndAlso UserCanSettleCashByPermissionMapId(permissionMapId) Then
                ' Clearing every panel before showing the drawers keeps the drawer panel from
                ' overlapping whatever screen was open.
                Me.HideAllScreens()
                Me.CashDrawersVisible = True
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves a permission map id to its permission and returns True only when cash sales and
    ''' settling are both allowed. Every lookup failure or unset value collapses to False through
    ''' the Catch, so callers treat "unknown" the same as "not allowed".
    ''' </summary>
    Private Function UserCanSettleCashByPermissionMapId(permissionMapId As Integer) As Boolean
        Try
            ' PermissionId is nullable, so FirstOrDefault yields Nothing when no mapping has this
            ' id, and also when the mapping's PermissionId is unset. In both cases .Value throws
            ' InvalidOperationException, which the Catch turns into False.
            Dim permissionId As Integer = Dataservice.PermissionMapListAll.
                Where(Function(x) x.PermissionMapId = permissionMapId).
                Select(Function(x) x.PermissionId).
                FirstOrDefault.Value

            ' If no permission has this id, permission is Nothing and the next line throws
            ' NullReferenceException, which again ends as False.
            Dim permission = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = permissionId).FirstOrDefault

            Dim allowCashSale = permission.AllowCashSale
            Dim allowSettle = permission.AllowSettle

            ' Nullable AndAlso follows three-valued logic. True and True gives True. False with
            ' anything gives False. True with Nothing gives Nothing. For example, AllowCashSale
            ' True and AllowSettle unset gives Nothing.
            allowSettle = allowCashSale AndAlso allowSettle
            ' .Value on a Nothing result throws, and the Catch returns False. So an unset flag
            ' never grants permission; only both flags True yield True.
            Return allowSettle.Value
        Catch ex As Exception
            ' Every failure is logged before returning False. A missing mapping or permission
            ' therefore leaves an entry in the error log as well as hiding the drawer screen.
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


End Class
