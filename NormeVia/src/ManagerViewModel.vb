' Partial view model behind the manager screens: drawer resets and counts, end of day, cash drops,
' employee banking, event pricing, mini reports, menu item counters and system panels. It keeps
' their option flags, visibility flags, texts and bound collections in fields. InitializeCommands
' attaches each bound command to a handler, converting the command parameter on the way. The
' handlers shown look a record up in a bound list by id or guid, store it in a property for a
' later step, and set a visibility flag to open a confirmation or entry panel. Any exception
' inside a handler is written to ErrorLog, so a failed click does not propagate.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.Win32
Imports PosExtensions
Imports SettingsHelpers
Imports Microsoft.VisualBasic.CompilerServices
Imports Xamarin.Forms

Partial Public Class ManagerViewModel : Inherits BaseViewModel

#Region "Private Members"

    ''' <summary>
    ''' Option flags for the drawer reset and end-of-day flows, kept next to the confirmation and
    ''' report-printing choices that the view reflects.
    ''' </summary>
    Private drawerResetHideTotals As Boolean
    Private endOfDayHideTotals As Boolean
    Private endOfDayConfirmation As Boolean
    Private suppressPrintEndOfDayReport As Boolean
    Private _windowsStartupEnabled As Boolean
    Private _activeScreen As eScreens
    ''' <summary>
    ''' The number pads' input limit: the location setting that the base view model loads.
    ''' </summary>
    Private ReadOnly Property _numberPadInputLimit As Integer
        Get
            Return NumberPadInputLimit
        End Get
    End Property

    ''' <summary>
    ''' Per-role end-of-shift choices, one pair for servers and one for drivers: automatic clock-out
    ''' and printing the report.
    ''' </summary>
    Private _endShiftServerAutoClockOut As Boolean
    Private _endShiftPrintServerReport As Boolean
    Private _endShiftDriverAutoClockOut As Boolean
    Private _endShiftPrintDriverReport As Boolean

    ''' <summary>
    ''' Payout settings for driver reports and server banking: the vendor and reason ids that
    ''' payouts are recorded under, and whether gratuities and delivery charges are deducted.
    ''' </summary>
    Private _driverReportDeductDeliveryCharges As Boolean
    Private _driverPayoutVendorID As Integer
    Private _serverPayoutVendorID As Integer
    Private _driverReportDeductNonCashGratuities As Boolean
    Private _driverGratuityPayoutReasonId As Integer
    Private _serverBankingDeductGratuities As Boolean
    Private serverGratuityPayoutReasonId As Integer

    Private printOrderAfterVoid As Boolean
    Private endOfDayVoidOpenOrders As Boolean
    Private showEndOfDayEventWeather As Boolean
    Private disableEndOfDayOpenPreauth As Boolean
    Private disableEndOfDayDrawerResetRequired As Boolean
    Private disableEndOfDayOpenTickets As Boolean
    Private lastDrawerResetId As Integer
    Private lastEndOfDayID As Integer
    Private openDrawerAfterDrawerReset As Boolean
    Private printDrawerResetReport As Boolean

    '// View Control
    Private _headerText As String
    ''' <summary>
    ''' Xamarin.Forms GridLength, so the view can size the drawer-count id row from the view model
    ''' rather than only hide it.
    ''' </summary>
    Private _DrawerCountIDRowHeight As GridLength
    Private _EndOfDayConfirmationVisible As Boolean
    Private _DrawerResetHideTotalsVisible As Boolean
    Private _DrawerResetReportVisible As Boolean
    Private _EndOfDayReportVisible As Boolean
    Private _DrawerCountCashInDrawerVisible As Boolean
    Private _WelsanexPosLogoVisible As Boolean
    Private _PrivateBrandedLogoVisible As Boolean
    Private _CashDrawersButtonVisible As Boolean
    Private _EndOfDayButtonVisible As Boolean
    Private _ReportsButtonVisible As Boolean
    Private _CashDropsButtonVisible As Boolean
    Private _EmployeeBankingButtonVisible As Boolean
    Private _SystemButtonVisible As Boolean
    Private _ShutDownButtonVisible As Boolean
    Private _WindowsStartupVisible As Boolean
    Private _CashDrawerSettingsVisible As Boolean
    Private _EventPricingVisible As Boolean
    Private _ExternalApp1Visible As Boolean
    Private _CashDrawersVisible As Boolean
    Private _EndOfDayVisible As Boolean
    Private _ReportsVisible As Boolean
    Private _OrdersVisible As Boolean
    Private _CashDropsVisible As Boolean
    Private _LogoVisible As Boolean
    Private _HeaderVisible As Boolean
    Private _EmployeeBankingVisible As Boolean
    Private _CashDrawerCountVisible As Boolean
    Private _DrawerCountCurrencyVisible As Boolean
    Private _DrawerCountCoinVisible As Boolean
    Private _DrawerCountChecksVisible As Boolean
    Private _DrawerCountGiftCertificatesVisible As Boolean
    Private _DrawerStartAmountVisible As Boolean
    Private _DrawerStartAmountErrorVisible As Boolean

    Private _ExternalApp2Visible As Boolean
    Private _ExternalApp3Visible As Boolean
    Private _EndShiftVisible As Boolean
    Private _EmployeeBankDepositConfirmVisible As Boolean
    Private _EmployeeBankDepositVisible As Boolean
    Private _EmployeeBankDepositErrorVisible As Boolean
    Private _CashDropDrawerSelectVisible As Boolean
    Private _CashDropsDeleteConfirmationVisible As Boolean
    Private _CashDropErrorVisible As Boolean
    Private _DrawerCountChecksButtonVisible As Boolean
    Private _DrawerCountGiftCertificatesButtonVisible As Boolean
    Private _DrawerCountAmountErrorVisible As Boolean
    Private _DrawerCountIDErrorVisible As Boolean
    Private _DrawerResetSelectDrawerVisible As Boolean
    Private _SystemVisible As Boolean
    Private _ShutDownVisible As Boolean
    Private _MenuItemCountersVisible As Boolean
    Private _ClearMenuItemCountersVisible As Boolean
    Private _NewMenuItemCounterVisible As Boolean

    ''' <summary>
    ''' String paths for the logo and weather images, one field for each of the six weather slots.
    ''' </summary>
    Private _PrivateLogoImagePath As String
    Private _WeatherImagePathData1 As String
    Private _WeatherImagePathData2 As String
    Private _WeatherImagePathData3 As String
    Private _WeatherImagePathData4 As String
    Private _WeatherImagePathData5 As String
    Private _WeatherImagePathData6 As String
    Private _ExternalApp1Text As String
    Private _ExternalApp1Command As String
    Private _ExternalApp2Text As String
    Private _ExternalApp2Command As String
    Private _ExternalApp3Text As String
    Private _ExternalApp3Command As String
    Private _DrawerStartAmountText As String
    Private _EndShiftMessage As String
    Private _PracticeModeHeaderText As String
    Private _PracticeModeButtonText As String
    Private _WindowsStartupHeaderText As String
    Private _DrawerStartAmountHeaderText As String
    Private _DrawerStartAmountPromptEnabled As Boolean
    Private _DrawerStartAmountButtonText As String
    Private _WindowsStartupButtonText As String
    Private _EventPricingSelectedText As String
    Private _EmployeeBankDepositText As String
    Private _CashDropText As String
    Private _ResetDrawerButtonPathData As String
    Private _DrawerCountAmountBackground As String
    Private _DrawerCountIDBackground As String
    Private _DrawerCountNumberPadHeaderText As String
    Private _CashDrawerReportText As String
    Private _DrawerCountAmountText As String
    Private _DrawerCountIDText As String
    Private _ProgramVersion As String
    Private _ResetDrawerButtonText As String
    Private _DebugLogEnabledText As String

    Private _LoginEnableWindowsRebootButton As Boolean
    Private _LoginEnableWindowsShutdownButton As Boolean
    Private _EndShiftButtonEnabled As Boolean
    Private _ShowDrawerCount As Boolean
    Private _AssignCashDrawers As Boolean
    Private _DrawerCountIDSelected As Boolean
    Private _EventPricingSelectedID As Integer
    Private _EventPricingAutomatic As ObservableCollection(Of EventPricing)
    Private _EventPricingManual As ObservableCollection(Of EventPricing)
    Private _EmployeeBankDepositToVoid As EmployeeBankDepositInfo
    Private _MenuItemCounters As ObservableCollection(Of MenuItemCounter)
    ''' <summary>
    ''' Declared with Dim, which makes it Private at class level in Visual Basic, the same access as
    ''' its neighbours.
    ''' </summary>
    Dim _RegularMenuItemsSorted As ObservableCollection(Of RegularMenu)
    Private _EmployeeBankDepositsList As ObservableCollection(Of EmployeeBankDepositInfo)
    Private _EmployeeBankEndShiftLogList As ObservableCollection(Of EndShiftLogInfo)
    Private _PaymentMethods As ObservableCollection(Of TransactionType)
    Private _EmployeeBankingList As ObservableCollection(Of EmployeeBankingInfo)
    ''' <summary>
    ''' Holds plain Integer values rather than order objects.
    ''' </summary>
    Private _VoidOrdersToPrint As ObservableCollection(Of Integer)
    Private _EndOfDaySpecialEvents As ObservableCollection(Of SpecialEvent)
    Private _CashDropsList As ObservableCollection(Of CashDropInfo)
    Private _ManagerReportsList As ObservableCollection(Of ManagerMiniReportInfo)
    Private _EmployeeBankingSelectedUserInfo As EmployeeBankingInfo
    Private _CashDropToAdd As CashDropInfo
    Private _CashDropToDelete As CashDropInfo
    Private _SelectedMiniReport As ManagerMiniReportInfo
    Private _EndOfDayInfo As EndOfDayInfo
    Private _CashDrawer1Info As CashDrawerResetInfo
    Private _CashDrawer2Info As CashDrawerResetInfo
    Private _ActiveCashDrawerInfo As CashDrawerResetInfo

    ''' <summary>
    ''' Command fields bound by the view. InitializeCommands assigns each one a RelayCommand.
    ''' </summary>
    Private _EmployeeBankingEndShiftReprintCommand As ICommand
    Private _EventPriceManualCommand As ICommand
    Private _DrawerStartAmountNumberPadButtonCommand As ICommand
    Private _EmployeeBankingEndShiftCommand As ICommand
    Private _EmployeeBankingDepositCommand As ICommand
    Private _EmployeeBankingDepositVoidCommand As ICommand
    Private _EmployeeBankDepositNumberPadCommand As ICommand
    Private _CashDropDeleteCommand As ICommand
    Private _CashDropNumberPadButtonCommand As ICommand
    Private _MainButtonClickedCommand As ICommand
    Private _DrawerCountNumberPadButtonCommand As ICommand
    Private _DrawerCountCheckDeleteCommand As ICommand
    Private _DrawerCountGiftCertificateDeleteCommand As ICommand
    Private _SpecialEventButtonClickedCommand As ICommand
    Private _MiniReportButtonClickedCommand As ICommand
    Private _MenuItemCountersButtonCommand As ICommand
    Private _MenuItemCounterItemSelectedCommand As ICommand
    Private _MenuItemCounterQtyCommand As ICommand
    Private _DeleteMenuItemCounterCommand As ICommand
    Private _DebugLogCommand As ICommand

    ''' <summary>
    ''' Selected item id and quantity text for the menu item counter being edited. The quantity
    ''' stays text until it is checked.
    ''' </summary>
    Private _SelectedMenuItemCounterItemId As Integer
    Private _SelectedMenuItemCounterQuantity As String

    Private _MenuCounterQuantityErrorVisible As Boolean

    Private _PrepPrintersVisible As Boolean
    Private _LicenseVisible As Boolean
    Private _DebugLogVisible As Boolean


#End Region

    ''' <summary>
    ''' Finds the cash drop whose CashDropID matches and stores it in CashDropToDelete for the
    ''' confirmation step. For example, with drops 4, 7 and 9, clicking 7 selects the second one.
    ''' </summary>
    Private Sub CashDropDeleteButtonClicked(cashDropId As Integer)
        Try
            For Each cashDrop In _CashDropsList
                If cashDrop.CashDropID = cashDropId Then
                    CashDropToDelete = cashDrop
                    ' Stops at the first match, so when ids repeat, the earliest drop in the list
                    ' wins.
                    Exit For
                End If
            Next
            ' Runs whether or not a match was found. On a miss, CashDropToDelete keeps whatever it
            ' held before.
            CashDropsDeleteConfirmationVisible = True
        Catch ex As Exception
            ' Also reached when _CashDropsList is Nothing, because For Each then throws. In that
            ' case the confirmation is never shown.
            ErrorLog.WriteErrorLog(ex, "CashDropDeleteButtonClicked")
        End Try
    End Sub

#Region "Commands"

    ''' <summary>
    ''' Builds every bound command. The lambdas only run later, when a command executes, so this Try
    ''' covers building the commands and not running them. An exception while building skips every
    ''' later assignment.
    ''' </summary>
    Private Sub InitializeCommands()
        Try

            ' The parameter must be an EventPricing. A Nothing parameter fails on .EventId inside
            ' an Async Sub lambda, and that exception surfaces on the synchronization context
            ' rather than returning to the caller.
            EventPriceManualCommand = _
                New RelayCommand(Of Object)(Async Sub(x As Object) Await EventPriceManualButtonClicked(CType(x, EventPricing).EventId))


            ' CType to String leaves Nothing as Nothing and turns any other value into its text
            ' under Visual Basic conversion rules.
            EmployeeBankingDepositVoidCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) EmployeeBankingDepositVoidButtonClicked(CType(x, String)))

            EmployeeBankDepositNumberPadCommand = _
                New RelayCommand(Of Object)(Async Sub(x As Object) Await EmployeeBankDepositNumberPadButtonClicked(CType(x, String)))

            EmployeeBankingDepositCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) EmployeeBankingDepositButtonClicked(CType(x, String)))

            EmployeeBankingEndShiftCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) EmployeeBankingEndShiftButtonClicked(CType(x, String)))

            ' CType from Object to Integer follows Visual Basic conversion rules: a string "12"
            ' becomes 12, and Nothing becomes 0. In that case the handler searches for drop 0.
            CashDropDeleteCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) CashDropDeleteButtonClicked(CType(x, Integer)))

            CashDropNumberPadButtonCommand = _
                New RelayCommand(Of Object)(Async Sub(x As Object) Await CashDropNumberPadButtonClicked(CType(x, String)))

            ' Needs a ManagerMiniReportInfo parameter. Any other type throws InvalidCastException,
            ' and Nothing fails on .ReportId before MiniReportButtonClicked is called.
            MiniReportButtonClickedCommand = _
                New RelayCommand(Of Object)(Async Sub(x As Object) Await MiniReportButtonClicked(CType(x, ManagerMiniReportInfo).ReportId))

            ' Uses the same Object-to-Integer conversion as the cash drop delete command, so a
            ' numeric string parameter also works.
            SpecialEventButtonClickedCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) SpecialEventButtonClicked(CType(x, Integer)))

            DrawerCountCheckDeleteCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) DrawerCountCheckDeleteClicked(CType(x, String)))

            DrawerCountGiftCertificateDeleteCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) DrawerCountGiftCertificateDeleteClicked(CType(x, String)))

            ' RelayCommand(Of String) hands the bound parameter over as a String. A parameter of
            ' any other type fails the cast before MainButtonClicked runs.
            MainButtonClickedCommand = _
                 New RelayCommand(Of String)(Async Sub(x As String) Await MainButtonClicked(x))

            ' Number pad keys reach this handler as Integer, while the other number pads receive
            ' String.
            DrawerCountNumberPadButtonCommand = _
               New RelayCommand(Of Object)(Sub(x As Object) DrawerCountNumberPadButtonClicked(CType(x, Integer)))

            ' Typed as String like the main buttons, so the key is passed to the awaited handler
            ' without a CType step.
            DrawerStartAmountNumberPadButtonCommand = _
              New RelayCommand(Of String)(Async Sub(x As String) Await DrawerStartAmountNumberPadButtonClicked(x))


            EmployeeBankingEndShiftReprintCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) EmployeeBankingEndShiftReprintButtonClicked(CType(x, String)))

            MenuItemCountersButtonCommand = _
                New RelayCommand(Of String)(Async Sub(x As String) Await MenuItemCountersButtonClicked(x))

            ' A parameter of Nothing selects item id 0 under the Integer conversion.
            MenuItemCounterItemSelectedCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) MenuItemCounterItemSelected(CType(x, Integer)))

            MenuItemCounterQtyCommand = _
                New RelayCommand(Of String)(Async Sub(x As String) Await MenuItemCounterQtyClicked(x))

            ' Typed on MenuItemCounter, so the bound item itself is passed rather than an id to
            ' look up.
            DeleteMenuItemCounterCommand = _
                New RelayCommand(Of MenuItemCounter)(Async Sub(x As MenuItemCounter) Await DeleteMenuItemCounter(x))

            ' The command parameter is ignored. Every execution makes the same EnableDebugLog
            ' call.
            DebugLogCommand = _
                New RelayCommand(Of Object)(Sub(x As Object) EnableDebugLog())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Commands Methods"

    ''' <summary>
    ''' Selects the employee whose UserGuid matches, then opens the deposit entry panel for that
    ''' employee.
    ''' </summary>
    Private Sub EmployeeBankingDepositButtonClicked(userGuid As String)
        Try
            For Each user In EmployeeBankingList
                If user.UserGuid = userGuid Then
                    EmployeeBankingSelectedUserInfo = user
                    ' Stops at the first match. When nothing matches,
                    ' EmployeeBankingSelectedUserInfo keeps the previously selected employee, or
                    ' Nothing.
                    Exit For
                End If
            Next

            ' Cleared before the panel opens, so each deposit starts from empty input rather than
            ' the last amount typed.
            EmployeeBankDepositText = String.Empty
            EmployeeBankDepositVisible = True
            ' Reads through LiabilityReport. If no employee is selected, or the employee has no
            ' report, the exception comes after the panel is already visible and goes to the log.
            Dim cashLiability As Decimal = EmployeeBankingSelectedUserInfo.LiabilityReport.Liability
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EmployeeBankingDepositButtonClicked")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the matching deposit for the void confirmation step.
    ''' </summary>
    Private Sub EmployeeBankingDepositVoidButtonClicked(DepositGuid As String)
        Try
            For Each deposit In EmployeeBankDepositsList
                If deposit.DepositGuid = DepositGuid Then
                    EmployeeBankDepositToVoid = deposit
                    ' Set only inside the match, unlike the cash drop delete. An unknown guid
                    ' shows no confirmation and leaves EmployeeBankDepositToVoid unchanged.
                    EmployeeBankDepositConfirmVisible = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Reached when EmployeeBankDepositsList is Nothing, among other failures. Nothing is
            ' shown in that case.
            ErrorLog.WriteErrorLog(ex, "EmployeeBankingDepositVoidButtonClicked")
        End Try
    End Sub

#End Region

End Class
