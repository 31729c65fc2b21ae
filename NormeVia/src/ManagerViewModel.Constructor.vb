' Sets up the manager screen's view model when it is built: the constructor subscribes to two
' messenger messages, runs a fixed chain of setup helpers, then blocks until InitialSetup
' finishes. The visibility helpers work on shared flags. InitializeVisibility sets the starting
' flags, HideAllScreens clears every screen flag including the logo, and ShowLogo turns the logo
' back on. So the start screen ends with just the logo and the program version. Report names are
' translated from TT_ text values, falling back to the English name. Each method catches and logs
' its own exceptions instead of passing them to the caller.
Imports System.Collections.ObjectModel
Imports System.IO
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Microsoft.Win32
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class ManagerViewModel
    Inherits BaseViewModel

#Region "Members"

    ''' <summary>
    ''' Run key under the current user, opened writable so automatic startup can be switched on or
    ''' off. OpenSubKey returns Nothing when the key is missing; where there is no registry (not
    ''' Windows) the key is Nothing.
    ''' </summary>
    Private rk As RegistryKey = Registry.CurrentUser?.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Run", True)

#End Region

    ''' <summary>
    ''' The setup calls run in a fixed order, and nothing from them is returned; each helper logs
    ''' its own failures, so one failing step does not stop the ones after it.
    ''' </summary>
    Public Sub New()

        Try

            ' WeakReferenceMessenger holds the recipient weakly, so these subscriptions do not
            ' keep the view model alive and no unregister call is needed for it to be collected.
            Messaging.IMessengerExtensions.Register(Of ViewModelInitialSetupMessage)(WeakReferenceMessenger.Default, Me, AddressOf OnViewModelInitialSetupMessage)
            ' The lambda ignores both the recipient and the message and only reruns
            ' TranslateManagerReports, throwing away its Boolean result, so a new set of
            ' translations is applied to the existing report list.
            Messaging.IMessengerExtensions.Register(Of UpdateTranslationsManagerReportsMessage)(WeakReferenceMessenger.Default, Me, Sub(r, x) TranslateManagerReports())

            InitializeCommands()
            InitializeProperties()
            ' After InitializeVisibility leaves LogoVisible True, HideAllScreens sets it False,
            ' and ShowLogo further down sets it True again; moving ShowLogo above HideAllScreens
            ' would leave a blank start screen.
            InitializeVisibility()
            HideAllScreens()
            SetDrawerCountTextFields()
            SetWeatherImagePathData()
            ShowLogo()
            SetWindowsStartupButtonText()

            ' Blocks the constructor until InitialSetup finishes. A failure arrives wrapped in
            ' an AggregateException and is logged below, leaving the earlier setup in place.
            Dim _taskResult = Task.Run(Function() InitialSetup()).Result

        Catch ex As Exception
            ' Since the helpers catch their own exceptions, this handler mainly sees failures from
            ' registering with the messenger or from the blocked InitialSetup task; the object is
            ' still constructed in either case.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds PaymentMethods from new TransactionType objects copied from
    ''' Dataservice.TransactionTypes, so setting HasPermission to True on each copy leaves the
    ''' source objects in Dataservice unchanged.
    ''' </summary>
    Private Sub GetPaymentMethods()
        Try
            ' The list is replaced, not cleared; an empty TransactionTypes gives an empty list,
            ' and an exception partway through leaves the new list holding only the entries added
            ' before it.
            PaymentMethods = New ObservableCollection(Of TransactionType)

            For Each paymentMethod In Dataservice.TransactionTypes
                Dim newPaymentMethod = New TransactionType With {.TransactionTypeId = paymentMethod.TransactionTypeId,
                                                    .TransactionType1 = paymentMethod.TransactionType1,
                                                    .ButtonIcon = paymentMethod.ButtonIcon,
                                                    .HasPermission = True,
                                                    .OpenDrawer = paymentMethod.OpenDrawer}

                PaymentMethods.Add(newPaymentMethod)
            Next

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the login logo: a LoginScreenImage.png in the application folder wins over the
    ''' built-in splash image, and the two logo flags are always set to opposite values.
    ''' </summary>
    Private Sub SetBackgroundImage()
        Try
            Dim imagePath As String = String.Empty
            imagePath = MiscUtilities.AppPath() & "\LoginScreenImage.png"


            ' For example, if the file is present, the custom path is used with
            ' PrivateBrandedLogoVisible True; if it is absent, the path becomes the relative
            ' resource "Resources/splashPlain.png" and ZenraRexLogoVisible is True.
            If File.Exists(imagePath) Then
                ZenraRexLogoVisible = False
                PrivateBrandedLogoVisible = True
                PrivateLogoImagePath = imagePath
            Else
                ZenraRexLogoVisible = True
                PrivateBrandedLogoVisible = False
                PrivateLogoImagePath = "Resources/splashPlain.png"
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the view to its start state by showing the program version as the header and marking
    ''' Start as the active screen; it does not hide other screens, so HideAllScreens is expected to
    ''' run first.
    ''' </summary>
    Public Sub ShowLogo()
        Try
            HeaderText = ProgramVersion
            _activeScreen = eScreens.Start
            LogoVisible = True
            _activeScreen = eScreens.Start


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills each report's TranslateDescription by exact match on its English Description.
    ''' Descriptions not in this chain keep whatever TranslateDescription they already had.
    ''' </summary>
    Private Function TranslateManagerReports() As Boolean
        Try

            For Each report In ManagerReportsList
                If report.Description = "INVENTORY USAGE" Then
                    ' Len returns 0 for both an empty string and Nothing. So if TT_INVENTORYUSAGE
                    ' is "" the shown text is "INVENTORY USAGE", and if it holds a translation
                    ' that translation is shown.
                    report.TranslateDescription = If(Len(TT_INVENTORYUSAGE) > 0, TT_INVENTORYUSAGE, "INVENTORY USAGE")
                ElseIf report.Description = "INVENTORY SHRINKAGE" Then
                    report.TranslateDescription = If(Len(TT_INVENTORYSHRINKAGE) > 0, TT_INVENTORYSHRINKAGE, "INVENTORY SHRINKAGE")
                ElseIf report.Description = "SERVER SALES REPORT" Then
                    report.TranslateDescription = If(Len(TT_SERVERSALESREPORT) > 0, TT_SERVERSALESREPORT, "SERVER SALES REPORT")
                ElseIf report.Description = "BAR ITEM SALES REPORT" Then
                    report.TranslateDescription = If(Len(TT_BARITEMSALESREPORT) > 0, TT_BARITEMSALESREPORT, "BAR ITEM SALES REPORT")
                ElseIf report.Description = "DRIVER LIABILITY REPORT" Then
                    report.TranslateDescription = If(Len(TT_DRIVERLIABILITYREPORT) > 0, TT_DRIVERLIABILITYREPORT, "DRIVER LIABILITY REPORT")
                ElseIf report.Description = "TIME SHEET ACTIVITY" Then
                    report.TranslateDescription = If(Len(TT_TIMESHEETACTIVITY) > 0, TT_TIMESHEETACTIVITY, "TIME SHEET ACTIVITY")
                ElseIf report.Description = "ITEM SALES REPORT" Then
                    report.TranslateDescription = If(Len(TT_ITEMSALESREPORT) > 0, TT_ITEMSALESREPORT, "ITEM SALES REPORT")
                ElseIf report.Description = "CREDIT CARD TRANSACTIONS" Then
                    report.TranslateDescription = If(Len(TT_CREDITCARDTRANSACTIONS) > 0, TT_CREDITCARDTRANSACTIONS, "CREDIT CARD TRANSACTIONS")
                ElseIf report.Description = "OPEN PREAUTH REPORT" Then
                    report.TranslateDescription = If(Len(TT_OPENPREAUTHREPORT) > 0, TT_OPENPREAUTHREPORT, "OPEN PREAUTH REPORT")
                ElseIf report.Description = "ORDER VOIDS" Then
                    report.TranslateDescription = If(Len(TT_ORDERVOIDS) > 0, TT_ORDERVOIDS, "ORDER VOIDS")
                ElseIf report.Description = "NON CASH TIPS REPORT" Then
                    report.TranslateDescription = If(Len(TT_NONCASHTIPSREPORT) > 0, TT_NONCASHTIPSREPORT, "NON CASH TIPS REPORT")
                ElseIf report.Description = "NON CASH TIPS DETAIL" Then
                    report.TranslateDescription = If(Len(TT_NONCASHTIPSDETAIL) > 0, TT_NONCASHTIPSDETAIL, "NON CASH TIPS DETAIL")
                ElseIf report.Description = "CREDIT CARD TIPS REPORT" Then
                    report.TranslateDescription = If(Len(TT_CREDITCARDTIPSREPORT) > 0, TT_CREDITCARDTIPSREPORT, "CREDIT CARD TIPS REPORT")
                ElseIf report.Description = "LOW INVENTORY (ESTIMATE)" Then
                    report.TranslateDescription = If(Len(TT_LOWINVENTORYESTIMATE) > 0, TT_LOWINVENTORYESTIMATE, "LOW INVENTORY (ESTIMATE)")
                ElseIf report.Description = "LOW INVENTORY (ACTUAL)" Then
                    report.TranslateDescription = If(Len(TT_LOWINVENTORYACTUAL) > 0, TT_LOWINVENTORYACTUAL, "LOW INVENTORY (ACTUAL)")
                ElseIf report.Description = "CREDIT CARD TOTALS" Then
                    report.TranslateDescription = If(Len(TT_CREDITCARDTOTALS) > 0, TT_CREDITCARDTOTALS, "CREDIT CARD TOTALS")
                ElseIf report.Description = "MANDATORY GRATUITIES" Then
                    report.TranslateDescription = If(Len(TT_MANDATORYGRATUITIES) > 0, TT_MANDATORYGRATUITIES, "MANDATORY GRATUITIES")
                ElseIf report.Description = "COMPS BY ITEM TYPE" Then
                    report.TranslateDescription = If(Len(TT_COMPSBYITEMTYPE) > 0, TT_COMPSBYITEMTYPE, "COMPS BY ITEM TYPE")
                ElseIf report.Description = "LINE ITEM DISCOUNTS" Then
                    report.TranslateDescription = If(Len(TT_LINEITEMDISCOUNTS) > 0, TT_LINEITEMDISCOUNTS, "LINE ITEM DISCOUNTS")
                ElseIf report.Description = "PRICE CHANGES" Then
                    report.TranslateDescription = If(Len(TT_PRICECHANGES) > 0, TT_PRICECHANGES, "PRICE CHANGES")
                ElseIf report.Description = "REFUNDS" Then
                    report.TranslateDescription = If(Len(TT_REFUNDS) > 0, TT_REFUNDS, "REFUNDS")
                ElseIf report.Description = "TRANSACTION DETAILS" Then
                    report.TranslateDescription = If(Len(TT_TRANSACTIONDETAILS) > 0, TT_TRANSACTIONDETAILS, "TRANSACTION DETAILS")
                ElseIf report.Description = "DELIVERY CHARGE DETAILS" Then
                    report.TranslateDescription = If(Len(TT_DELIVERYCHARGEDETAILS) > 0, TT_DELIVERYCHARGEDETAILS, "DELIVERY CHARGE DETAILS")
                ElseIf report.Description = "MANDATORY GRATUITY DETAILS" Then
                    report.TranslateDescription = If(Len(TT_GRATUITYDETAILS) > 0, TT_GRATUITYDETAILS, "MANDATORY GRATUITY DETAILS")
                ElseIf report.Description = "SURCHARGE DETAILS" Then
                    report.TranslateDescription = If(Len(TT_SURCHARGEDETAILS) > 0, TT_SURCHARGEDETAILS, "SURCHARGE DETAILS")
                ElseIf report.Description = "PERMISSION OVERRIDES" Then
                    report.TranslateDescription = If(Len(TT_PERMISSIONOVERRIDES) > 0, TT_PERMISSIONOVERRIDES, "PERMISSION OVERRIDES")
                End If
            Next

            ' True only when every report was handled without an exception; a False result can
            ' follow partial updates, because reports handled before the failure keep their new
            ' text.
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The button offers the opposite of the current state, so while WindowsStartupEnabled is True
    ''' it shows the turn-off text and the header says startup is enabled.
    ''' </summary>
    Private Sub SetWindowsStartupButtonText()
        Try

            WindowsStartupButtonText = If(WindowsStartupEnabled = True, TT_TURNOFFAUTOMATICSTARTUP, TT_TURNONAUTOMATICSTARTUP)
            WindowsStartupHeaderText = If(WindowsStartupEnabled = True, TT_AUTOMATICSTARTUPENABLED, TT_AUTOMATICSTARTUPDISABLED)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles debug logging, saves the new value, flags the other terminals' DBUpdateStatus rows,
    ''' then refreshes this window's binding and the main window.
    ''' </summary>
    Private Sub EnableDebugLog()
        Try
            ' This is a flip, not a set: calling the method twice returns the setting to where it
            ' started.
            Dataservice.DebugLogEnabled = Not Dataservice.DebugLogEnabled
            ' The value is saved under the key "DebugLogEnabled" only after it has been flipped,
            ' so the stored value matches the in-memory one.
            HttpClient.SaveBoolean("DebugLogEnabled", Dataservice.DebugLogEnabled)
            ' Every DBUpdateStatus row whose TerminalId differs from this station's id gets
            ' ForceUpdate = -1; this station's own row is left unchanged.
            HttpClient.SQLExecute("Update DBUpdateStatus Set ForceUpdate = -1 Where TerminalId <> " & MiscUtilities.GetPosStationId())
            ' Raised by name so bindings on DebugLogEnabled re-read the value that was just
            ' changed in Dataservice.
            OnPropertyChanged(NameOf(DebugLogEnabled))
            ' GetRequiredService throws if no MainWindowViewModel is registered; that exception is
            ' logged below, after the setting has already been saved and the rows updated.
            CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService(Of MainWindowViewModel).SetDebugLogEnabled()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub SetDebugLogEnabledText()
        Try

            ' The fixed English strings here are not translated, unlike the startup texts that
            ' come from TT_ values.
            DebugLogEnabledText = If(Dataservice.DebugLogEnabled = True, "DEBUG LOG ENABLED", "DEBUG LOG DISABLED")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starting flags for a new view model: LogoVisible is the only flag set to True here, and
    ''' every panel and error overlay listed starts hidden.
    ''' </summary>
    Private Sub InitializeVisibility()
        Try
            CashDrawersVisible = False
            CashDrawerCountVisible = False
            DrawerCountChecksVisible = False
            DrawerCountCoinVisible = False
            DrawerCountCurrencyVisible = False
            DrawerCountGiftCertificatesVisible = False
            EmployeeBankDepositVisible = False
            EmployeeBankDepositErrorVisible = False
            LogoVisible = True
            CashDropErrorVisible = False
            CashDropsDeleteConfirmationVisible = False
            CashDropDrawerSelectVisible = False
            EmployeeBankDepositConfirmVisible = False
            EndShiftVisible = False
            DrawerStartAmountVisible = False
            DrawerStartAmountErrorVisible = False
            EventPricingVisible = False
            WindowsStartupVisible = False
            CashDrawerSettingsVisible = False
            CashDrawerCountVisible = False
            ShutDownVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the flags for every main screen and sub-panel, the logo included, so the caller must
    ''' turn on the one screen it wants afterwards.
    ''' </summary>
    Public Sub HideAllScreens()
        Try
            EndOfDayConfirmationVisible = False
            DrawerResetHideTotalsVisible = False
            LogoVisible = False
            CashDrawersVisible = False
            EndOfDayVisible = False
            ReportsVisible = False
            OrdersVisible = False
            CashDropsVisible = False
            EmployeeBankingVisible = False
            EmployeeBankDepositVisible = False
            EndShiftVisible = False
            SystemVisible = False
            ShutDownVisible = False
            DrawerResetSelectDrawerVisible = False
            CashDrawerCountVisible = False
            DrawerCountCurrencyVisible = False
            DrawerStartAmountVisible = False
            EventPricingVisible = False
            WindowsStartupVisible = False
            CashDrawerSettingsVisible = False
            MenuItemCountersVisible = False
            ClearMenuItemCountersVisible = False
            NewMenuItemCounterVisible = False
            EndOfDayInfo.WeatherVisible = False
            PrepPrintersVisible = False
            DebugLogVisible = False
            ' WeatherVisible belongs to the nested EndOfDayInfo object, so a change notification
            ' for EndOfDayInfo itself is raised to make bindings through it refresh.
            OnPropertyChanged(NameOf(EndOfDayInfo))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
