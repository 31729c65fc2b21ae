' ReSharper disable InconsistentNaming
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Collections.ObjectModel

Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages

Imports CommunityToolkit.Mvvm.Messaging

Imports SettingsHelpers.ErrorLog

Imports PosExtensions
Imports PosExtensions.Manager.DrawerReset
Imports PosExtensions.Utilities


Partial Public Class ManagerViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region " MainButtons "

    ''' <summary>
    ''' Routes each manager-screen button press, identified by a string id, to the matching screen
    ''' change, server call or app-wide message. Every press first calls HideAllScreens, then the
    ''' matching Case sets the header text and visibility flags. For many screens it also records
    ''' _activeScreen, so pressing the same button again returns to the logo instead of reopening
    ''' the screen. Report data comes from awaited HttpClient calls such as drawer summaries, end of
    ''' day, cash drops and banking lists, and settings read through GetBooleanSetting decide what
    ''' the drawer and end-of-day reports include. Some ids re-enter this method with another id to
    ''' reuse its steps, and any exception is written to the error log instead of reaching the
    ''' caller.
    ''' </summary>
    Private Async Function MainButtonClicked(buttonId As String) As Task

        ' Everything, including the awaited server calls and Process.Start, runs inside this Try,
        ' so a failure part way through is logged and the method still completes normally. Any
        ' visibility flags set before the failure keep their new values.
        Try
            ' first hide all visible screens
            HideAllScreens()

            ' Ids must match one Case label exactly; several labels share one Case where the
            ' handling is identical apart from a number taken from the id.
            Select Case buttonId
                Case "DATABASE" ' start database manager application
                    Process.Start("backoffice.exe", "db")
                ' CASHDRAWERS is the toggling entry from the main button. CASHDRAWERSAFTERRESET
                ' runs the same loading steps but always ends with the drawers screen shown, which
                ' is what CANCELDRAWERCOUNT relies on when it re-enters this method.
                Case "CASHDRAWERS",
                     "CASHDRAWERSAFTERRESET"
                    ' check if the drawer count should be shown
                    Dim drawerCountSetting As Boolean = Await GetBooleanSetting("ShowDrawerCount")
                    ' When the count setting is on, the reset button is captioned as a count
                    ' action instead of a plain reset.
                    ResetDrawerButtonText = If(drawerCountSetting, TT_COUNTDRAWER, TT_RESETDRAWER)
                    ' check if cash drawer report should include all transactions
                    Dim cashDrawerReportTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportTransactions")
                    ' check if cash drawer report should include all non cash transactions
                    Dim cashDrawerReportNonCashTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportNonCashTransactions")
                    ' The three report flags are read fresh on every press and passed straight
                    ' into each summary request below, so a settings change takes effect on the
                    ' next press without a restart.
                    Dim cashDrawerReportVoidedTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportVoidedTransactions")
                    ' Without assigned drawers only drawer 1 is summarised and made active at
                    ' once. With assigned drawers both summaries are loaded and the user must pick
                    ' one through DRAWERONERESET or DRAWERTWORESET, which is what sets
                    ' ActiveCashDrawerInfo in that mode.
                    If Not _AssignCashDrawers Then
                        ' The drawer number and the start amount index must agree, here both 1, so
                        ' the summary is computed against that drawer's own start amount.
                        ActiveCashDrawerInfo = Await HttpClient.CashDrawerResetSummary(1, VatTax, TT_POSSTATION,
                                    TT_STARTAMOUNT, TT_DRAWER, TT_DRAWERREPORT, TT_DRAWERSTART, Dataservice.MiniReportHeaderText,
                                    MiscUtilities.GetPosStationId(), ManagerCashDrawers.DrawerStartAmount(1), cashDrawerReportTransactions, cashDrawerReportNonCashTransactions, cashDrawerReportVoidedTransactions)
                        ' Count colours are set only once an active drawer is known; the
                        ' two-drawer path defers this call until a drawer is selected.
                        SetDrawerCountColors()
                        HeaderText = TT_RESETCASHDRAWER
                    Else
                        ' Assigned drawers is enabled get cash drawer info for both cash drawers
                        CashDrawer1Info = Await HttpClient.CashDrawerResetSummary(1, VatTax, TT_POSSTATION,
                                TT_STARTAMOUNT, TT_DRAWER, TT_DRAWERREPORT, TT_DRAWERSTART,
                                Dataservice.MiniReportHeaderText, MiscUtilities.GetPosStationId(), ManagerCashDrawers.DrawerStartAmount(1), cashDrawerReportTransactions, cashDrawerReportNonCashTransactions, cashDrawerReportVoidedTransactions)
                        ' Drawer 2 is requested after drawer 1 has finished, because each request
                        ' is awaited in turn; a failure in the first request skips the second.
                        CashDrawer2Info = Await HttpClient.CashDrawerResetSummary(2, VatTax, TT_POSSTATION, TT_STARTAMOUNT,
                               TT_DRAWER, TT_DRAWERREPORT, TT_DRAWERSTART, Dataservice.MiniReportHeaderText,
                               MiscUtilities.GetPosStationId(), ManagerCashDrawers.DrawerStartAmount(2), cashDrawerReportTransactions, cashDrawerReportNonCashTransactions, cashDrawerReportVoidedTransactions)
                        ' The header prompts for a drawer choice because neither summary has
                        ' become the active one yet.
                        HeaderText = TT_SELECTTHECASHDRAWER
                    End If
                    ' ReSharper disable once UnreachableCode
                    HeaderVisible = True
                    ' This evaluates to the value of _AssignCashDrawers itself: the drawer picker
                    ' shows only in two-drawer mode.
                    DrawerResetSelectDrawerVisible = If(_AssignCashDrawers, True, False)
                    ' Only the main CASHDRAWERS id toggles. A second press while _activeScreen is
                    ' already CashDrawers hides the screen and shows the logo, although the
                    ' summaries above were still fetched from the server.
                    If buttonId = "CASHDRAWERS" Then
                        If _activeScreen <> eScreens.CashDrawers Then
                            CashDrawersVisible = True
                            ' The report shows only when the user may view totals and the
                            ' hide-totals flag is off. For example, permission True and flag False
                            ' gives Not True Or False, which is False, so the report is visible;
                            ' permission False or flag True hides it.
                            DrawerResetReportVisible = If(Not CurrentUser.CurrentPermission.AllowViewManagerScreenTotals Or drawerResetHideTotals, False, True)
                            ' This is always the opposite of DrawerResetReportVisible just above,
                            ' so exactly one of the report and the hide-totals notice is shown.
                            DrawerResetHideTotalsVisible = If(Not CurrentUser.CurrentPermission.AllowViewManagerScreenTotals Or drawerResetHideTotals, True, False)
                            _activeScreen = eScreens.CashDrawers
                        Else
                            ' Closing the screen clears the notice too, so it does not stay on top
                            ' of the logo.
                            CashDrawersVisible = False
                            DrawerResetHideTotalsVisible = False
                            ShowLogo()
                        End If
                    Else
                        ' The after-reset path never toggles off, so returning from a cancelled
                        ' count always lands on the drawers screen.
                        CashDrawersVisible = True
                        DrawerResetReportVisible = If(Not CurrentUser.CurrentPermission.AllowViewManagerScreenTotals Or drawerResetHideTotals, False, True)
                        ' This branch shows the hide-totals notice under the same condition as the
                        ' CASHDRAWERS branch: when either holds.
                        DrawerResetHideTotalsVisible = If(Not CurrentUser.CurrentPermission.AllowViewManagerScreenTotals Or drawerResetHideTotals, True, False)
                        ' Recording the screen here lets a later CASHDRAWERS press recognise it as
                        ' open and close it.
                        _activeScreen = eScreens.CashDrawers
                    End If


                ' Only the start-amount panel is made visible; any other panel was already hidden
                ' at the top of the method.
                Case "CHANGEDRAWERSTARTAMOUNT"
                    DrawerStartAmountVisible = True

                ' The report flags are read again here because the values read in the CASHDRAWERS
                ' case were locals that no longer exist.
                Case "DRAWERONERESET"
                    Dim reportTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportTransactions")
                    Dim reportNonCashTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportNonCashTransactions")
                    Dim reportVoidedTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportVoidedTransactions")
                    ' Selecting drawer 1 replaces ActiveCashDrawerInfo with a fresh server
                    ' summary, so the later RESETDRAWER and PRINTDRAWERRESET act on this drawer.
                    ActiveCashDrawerInfo = Await HttpClient.CashDrawerResetSummary(1, VatTax, TT_POSSTATION, TT_STARTAMOUNT, TT_DRAWER, TT_DRAWERREPORT,
                            TT_DRAWERSTART, Dataservice.MiniReportHeaderText, MiscUtilities.GetPosStationId(), ManagerCashDrawers.DrawerStartAmount(1), reportTransactions, reportNonCashTransactions, reportVoidedTransactions)
                    SetDrawerCountColors()
                    ' The drawer number is appended to the reset title, for example the reset
                    ' title followed by " 1", so the user can see which drawer is active.
                    HeaderText = TT_RESETCASHDRAWER.ToString() & " 1"
                    HeaderVisible = True
                    ' The picker is hidden once a drawer has been chosen; pressing CASHDRAWERS
                    ' again brings it back.
                    DrawerResetSelectDrawerVisible = False
                    CashDrawersVisible = True
                ' Mirrors DRAWERONERESET for drawer 2, using index 2 both for the summary request
                ' and for the start amount.
                Case "DRAWERTWORESET"
                    Dim reportTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportTransactions")
                    Dim reportNonCashTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportNonCashTransactions")
                    Dim reportVoidedTransactions As Boolean = Await GetBooleanSetting("CashDrawerReportVoidedTransactions")
                    ' Drawer 2's summary becomes the active one, so the reset and print actions
                    ' that follow apply to drawer 2.
                    ActiveCashDrawerInfo = Await HttpClient.CashDrawerResetSummary(2, VatTax, TT_POSSTATION,
                            TT_STARTAMOUNT, TT_DRAWER, TT_DRAWERREPORT, TT_DRAWERSTART,
                           Dataservice.MiniReportHeaderText, MiscUtilities.GetPosStationId(), ManagerCashDrawers.DrawerStartAmount(2), reportTransactions, reportNonCashTransactions, reportVoidedTransactions)
                    SetDrawerCountColors()
                    HeaderText = TT_RESETCASHDRAWER.ToString() & " 2"
                    HeaderVisible = True
                    DrawerResetSelectDrawerVisible = False
                    CashDrawersVisible = True

                ' With drawer counting enabled, a reset first clears and shows the count entry
                ' fields and opens the drawer so the cash can be counted. The actual reset then
                ' waits for RESETDRAWERSAVECOUNT.
                Case "RESETDRAWER"
                    If _ShowDrawerCount Then
                        ' Clearing the count fields first keeps figures from an earlier count out
                        ' of this one.
                        ResetDrawerCountFields() ' reset all values
                        DrawerCountCurrencyVisible = True
                        SetDrawerCountTextFields()
                        CashDrawerCountVisible = True
                        ' The drawer is opened only after the count fields are visible, so the
                        ' screen is ready when the cash is reached.
                        Await OpenCashDrawer()
                    Else
                        ' Without counting, the reset happens at once and the False argument tells
                        ' ResetCashDrawer there is no count to save.
                        Await ResetCashDrawer(False)
                    End If

                ' This is the second step of the counted reset: True asks ResetCashDrawer to store
                ' the count entered on the fields shown by RESETDRAWER.
                Case "RESETDRAWERSAVECOUNT"
                    Await ResetCashDrawer(True)

                Case "CANCELDRAWERCOUNT" ' POS02
                    ' Re-entering with CASHDRAWERSAFTERRESET hides all screens again, reloads the
                    ' drawer summaries and forces the drawers screen open. It recurses only one
                    ' level, because that id never calls back into this method.
                    Await MainButtonClicked("CASHDRAWERSAFTERRESET")

                Case "PRINTDRAWERRESET"
                    CashDrawersVisible = True
                    ' Prints the report held by ActiveCashDrawerInfo, so in two-drawer mode a
                    ' drawer must have been selected first.
                    MiniReportFormat.PrintMiniReport(ActiveCashDrawerInfo.CashDrawerReport, "drawer reset report")

                Case "PRINTENDOFDAY"
                    EndOfDayVisible = True
                    ' Prints whatever EndOfDayInfo was last loaded by the ENDOFDAY case and keeps
                    ' the end-of-day screen showing.
                    MiniReportFormat.PrintMiniReport(EndOfDayInfo.EndOfDayReport, "end of day report")

                Case "ENDOFDAY"
                    ' get setting for end of day hide totals
                    Dim drawerHideTotals As Boolean = Await GetBooleanSetting("EndOfDayHideTotals")
                    ' Same visibility rule as the drawer report: totals show only with permission
                    ' and with the EndOfDayHideTotals setting off.
                    EndOfDayReportVisible = If(Not CurrentUser.CurrentPermission.AllowViewManagerScreenTotals Or drawerHideTotals, False, True)
                    HeaderText = TT_ENDOFDAY

                    ' create the end of day EndOfDayInfo class object
                    Dim parms = Await GetCreateEndOfDayReportParamsDTO()

                    ' call the server to create the end of day and fill 
                    ' in all the appropriate data and binds to properties to view
                    EndOfDayInfo = Await HttpClient.EndOfDay(parms)

                    ' Bind the button visibility's
                    SetEndOfDayButtonVisibility()
                    ' The end-of-day request above runs on every press, including the press that
                    ' closes this screen, because the check for an already open screen comes after
                    ' it.
                    If _activeScreen <> eScreens.Endofday Then
                        ' Show the end of day report
                        _activeScreen = eScreens.Endofday
                        ' Opening the screen also turns the header on; closing it leaves the
                        ' header to ShowLogo.
                        HeaderVisible = True
                        EndOfDayVisible = True
                    Else
                        ' Now show the logo again
                        ShowLogo()
                        EndOfDayVisible = False
                    End If

                Case "RUNENDOFDAY"
                    ' When end-of-day confirmation is switched on, the run is deferred to
                    ' RUNENDOFDAYCONFIRM after the user accepts; otherwise it runs at once.
                    If endOfDayConfirmation Then
                        EndOfDayConfirmationVisible = True
                    Else
                        Await RunEndOfDay()
                    End If

                ' This id is reached only from the confirmation panel, so it runs the end of day
                ' without asking again.
                Case "RUNENDOFDAYCONFIRM"

                    ' user has confirmed request to run the end of day
                    ' confirmation has been displayed to the user
                    Await RunEndOfDay()

                ' Cancelling hides the confirmation and returns to the end-of-day screen without
                ' running anything.
                Case "RUNENDOFDAYCANCEL"
                    EndOfDayVisible = True
                    EndOfDayConfirmationVisible = False

                Case "WEATHER1"
                    ' Each weather button sets a fixed id from 1 to 6 together with its matching
                    ' description and image path, then saves all three to the server in one
                    ' UpdateWeather call.
                    EndOfDayInfo.WeatherImageId = 1
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION1
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData1
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    ' A change notification for the whole EndOfDayInfo property makes the bindings
                    ' that read its members re-evaluate, since the object reference itself has not
                    ' changed.
                    OnPropertyChanged(NameOf(EndOfDayInfo))

                ' Same steps as WEATHER1, with id 2 and its own description and image.
                Case "WEATHER2"
                    EndOfDayInfo.WeatherImageId = 2
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION2
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData2
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    OnPropertyChanged(NameOf(EndOfDayInfo))

                ' Same steps as WEATHER1, with id 3. The string "EndOfDayInfo" names the same
                ' property as NameOf(EndOfDayInfo).
                Case "WEATHER3"
                    EndOfDayInfo.WeatherImageId = 3
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION3
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData3
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    EndOfDayInfo.WeatherVisible = True
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    OnPropertyChanged("EndOfDayInfo")

                ' Same steps as WEATHER1, with id 4.
                Case "WEATHER4"
                    EndOfDayInfo.WeatherImageId = 4
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION4
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData4
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    OnPropertyChanged("EndOfDayInfo")

                ' Same steps as WEATHER1, with id 5.
                Case "WEATHER5"
                    EndOfDayInfo.WeatherImageId = 5
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION5
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData5
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    OnPropertyChanged("EndOfDayInfo")

                ' Same steps as WEATHER1, with id 6.
                Case "WEATHER6"
                    EndOfDayInfo.WeatherImageId = 6
                    EndOfDayInfo.WeatherImageDescription = TT_WEATHERIMAGEDESCRIPTION6
                    EndOfDayInfo.WeatherImagePathData = WeatherImagePathData6
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateWeather(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = True
                    OnPropertyChanged("EndOfDayInfo")


                ' All six temperature ids share one handler, which reads the level from the
                ' trailing digit of the id.
                Case "TEMPERATURE1",
                    "TEMPERATURE2",
                    "TEMPERATURE3",
                    "TEMPERATURE4",
                    "TEMPERATURE5",
                    "TEMPERATURE6"

                    ' Removing the prefix leaves only the digit, for example "TEMPERATURE4"
                    ' becomes "4" and CInt gives 4. The arguments start at position 1, replace
                    ' every occurrence and compare case-sensitively.
                    EndOfDayInfo.TemperatureID = CInt(Microsoft.VisualBasic.Strings.Replace(buttonId, "TEMPERATURE", String.Empty, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary))
                    ' call the server to update this information in the database for the end of day object passed in
                    Await HttpClient.UpdateTemperature(EndOfDayInfo)
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' show  confirmation
                    EndOfDayInfo.TemperatureConfirmationVisible = True
                    ' get text value
                    If EndOfDayInfo.TemperatureID = 1 Then
                        ' Ids 1 to 5 each map to a text label; id 6 matches none of these
                        ' branches, so its previous TemperatureIDText stays unchanged.
                        EndOfDayInfo.TemperatureIDText = TT_VERYCOLD
                    ElseIf EndOfDayInfo.TemperatureID = 2 Then
                        EndOfDayInfo.TemperatureIDText = TT_COLD
                    ElseIf EndOfDayInfo.TemperatureID = 3 Then
                        EndOfDayInfo.TemperatureIDText = TT_MODERATE
                    ElseIf EndOfDayInfo.TemperatureID = 4 Then
                        EndOfDayInfo.TemperatureIDText = TT_HOT
                    ElseIf EndOfDayInfo.TemperatureID = 5 Then
                        EndOfDayInfo.TemperatureIDText = TT_VERYHOT
                    End If
                    ' The notification is raised after the label is set, so the view reads both
                    ' the new id and its text together.
                    OnPropertyChanged("EndOfDayInfo")

                ' The change buttons only hide their confirmation panel to bring the selector
                ' back; nothing is sent to the server until a new choice is made.
                Case "CHANGEWEATHER"
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' hide confirmation
                    EndOfDayInfo.WeatherConfirmationVisible = False

                Case "CHANGETEMPERATURE"
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' hide confirmation
                    EndOfDayInfo.TemperatureConfirmationVisible = False

                ' Saving notes is delegated to SaveNotes, which is called without Await.
                Case "SAVENOTES"
                    SaveNotes()

                Case "CHANGENOTES"
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' hide confirmation
                    EndOfDayInfo.NotesConfirmationVisible = False

                Case "CHANGESPECIALEVENT"
                    ' bind to view
                    EndOfDayInfo.WeatherVisible = True
                    ' hide confirmation
                    EndOfDayInfo.SpecialEventConfirmationVisible = False

                ' Opens the on-screen keyboard in notes mode under the title "END OF DAY NOTE",
                ' keeping the weather panel visible behind it.
                Case "EDITNOTES"
                    EndOfDayInfo.WeatherVisible = True
                    ShowKeyboard(eOnScreenKeyboardType.XamarinNotesMixed, "END OF DAY NOTE", 20, String.Empty, String.Empty, 0, False)

                Case "REPORTS"
                    ' The first mini report is selected before the screen is shown, so the list
                    ' opens with a report already chosen. A second press returns to the logo.
                    If _activeScreen <> eScreens.Reports Then
                        HeaderText = TT_MINIREPORTS
                        ' bind to view

                        Await SelectFirstMiniReport()

                        HeaderVisible = True
                        ReportsVisible = True
                        _activeScreen = eScreens.Reports
                    Else
                        ShowLogo()
                    End If

                Case "PRINTMINIREPORT"
                    HeaderVisible = True
                    ReportsVisible = True
                    ' Prints the text of the report currently selected on the reports screen.
                    MiniReportFormat.PrintMiniReport(SelectedMiniReport.ReportText, "manager report")

                ' The orders screen does not toggle: each press shows it again.
                Case "ORDERS"
                    HeaderText = TT_ORDERMANAGEMENT
                    HeaderVisible = True
                    OrdersVisible = True

                Case "CASHDROPS"
                    If _activeScreen <> eScreens.CashDrops Then
                        ' The cash-drop list is reloaded from the server each time the screen
                        ' opens, and is copied into a new ObservableCollection so the view is
                        ' bound to a fresh list.
                        CashDropsList = New ObservableCollection(Of CashDropInfo)(Await HttpClient.CashDropsList())
                        HeaderText = TT_CASHDROPS
                        HeaderVisible = True
                        CashDropsVisible = True
                        ' New drops default to drawer 1; the drawer picker below lets two-drawer
                        ' setups choose drawer 2.
                        CashDropToAdd.CashDrawerId = 1
                        CashDropToAdd.CashDrawerIdText = TT_CASHDRAWER & " " & CashDropToAdd.CashDrawerId
                        CashDropDrawerSelectVisible = If(_AssignCashDrawers, True, False)
                        _activeScreen = eScreens.CashDrops
                    Else
                        ShowLogo()
                    End If

                ' After deleting, the list is shown again and the delete confirmation closed.
                Case "CASHDROPDELETE"
                    Await DeleteCashDrop()
                    CashDropsVisible = True
                    CashDropsDeleteConfirmationVisible = False

                ' Cancelling a delete returns to the list unchanged.
                Case "CASHDROPDELETECANCEL"
                    CashDropsVisible = True
                    CashDropsDeleteConfirmationVisible = False

                ' Both drawer buttons share one handler, which takes the drawer number from the
                ' end of the id.
                Case "CASHDROPDRAWERSELECT1",
                    "CASHDROPDRAWERSELECT2"
                    ' pull the number from the buttonId and save to CashDropToAdd
                    CashDropToAdd.CashDrawerId = CInt(Microsoft.VisualBasic.Strings.Replace(buttonId, "CASHDROPDRAWERSELECT", String.Empty, 1, -1, Microsoft.VisualBasic.CompareMethod.Binary))
                    ' set the Text value for the drawer name
                    CashDropToAdd.CashDrawerIdText = "CASH DRAWER " & CashDropToAdd.CashDrawerId.ToString()
                    ' After a drawer is chosen the picker closes and the drop form shows again.
                    CashDropsVisible = True
                    CashDropDrawerSelectVisible = False

                Case "EMPLOYEEBANKING"
                    If _activeScreen <> eScreens.EmployeeBanking Then
                        ' Opening banking loads three lists one after another: balances, deposits
                        ' and end-shift logs. A failure in any of them stops the screen from
                        ' opening.
                        EmployeeBankingList = New ObservableCollection(Of EmployeeBankingInfo)(Await HttpClient.EmployeeBankingList(ServerPermissionId, DriverPermissionId, VatTax, TT_MAXIMUMAMOUNT))
                        EmployeeBankDepositsList = New ObservableCollection(Of EmployeeBankDepositInfo)(Await HttpClient.DepositsList())
                        EmployeeBankEndShiftLogList = New ObservableCollection(Of EndShiftLogInfo)(Await HttpClient.EndShiftLogsList())
                        HeaderText = TT_EMPLOYEEBANKING
                        HeaderVisible = True
                        EmployeeBankingVisible = True
                        _activeScreen = eScreens.EmployeeBanking
                    Else
                        ShowLogo()
                    End If

                ' Cancelling a deposit closes the deposit panel and shows the banking screen
                ' again.
                Case "EMPLOYEEBANKINGDEPOSITCANCEL"
                    EmployeeBankingVisible = True
                    EmployeeBankDepositVisible = False

                Case "EMPLOYEEBANKDEPOSITVOID"
                    ' void the selected deposit
                    Await VoidDeposit()

                ' Cancelling a void closes the confirmation and shows the banking screen again.
                Case "EMPLOYEEBANKDEPOSITVOIDCANCEL"
                    EmployeeBankDepositConfirmVisible = False
                    EmployeeBankingVisible = True

                Case "PRINTENDSHIFTREPORT"
                    EmployeeBankingVisible = True
                    EndShiftVisible = True
                    ' Prints the liability report of the employee currently selected in the
                    ' banking list.
                    MiniReportFormat.PrintMiniReport(EmployeeBankingSelectedUserInfo.LiabilityReport.Report, "end shift report")

                Case "ENDSHIFTCANCEL"
                    EndShiftVisible = False
                    EmployeeBankingVisible = True

                Case "ENDSHIFTCONFIRM"
                    ' end the users shift
                    Await EndShift()
                    ' The banking list is reloaded after the shift ends so the view shows the
                    ' server's updated figures.
                    EmployeeBankingList = New ObservableCollection(Of EmployeeBankingInfo)(Await HttpClient.EmployeeBankingList(ServerPermissionId, DriverPermissionId, VatTax, TT_MAXIMUMAMOUNT))
                    EndShiftVisible = False
                    EmployeeBankingVisible = True

                Case "SHUTDOWN"
                    ' Shutdown and System use the same toggle as the other main screens: a second
                    ' press while open returns to the logo.
                    If _activeScreen <> eScreens.Shutdown Then
                        HeaderText = TT_SHUTDOWN
                        HeaderVisible = True
                        ShutDownVisible = True
                        _activeScreen = eScreens.Shutdown
                    Else
                        ShowLogo()
                    End If

                Case "SYSTEM"
                    If _activeScreen <> eScreens.System Then
                        HeaderText = TT_SYSTEM
                        HeaderVisible = True
                        SystemVisible = True
                        _activeScreen = eScreens.System
                    Else
                        ShowLogo()
                    End If

                ' The license view stays on the system screen and is shown by whichever recipient
                ' handles ShowLicenseMessage through the shared messenger.
                Case "SHOWLICENSE"
                    HeaderVisible = True
                    SystemVisible = True
                    _activeScreen = eScreens.System
                    WeakReferenceMessenger.Default.Send(New ShowLicenseMessage())

                Case "SHOWSTATIONID"
                    WeakReferenceMessenger.Default.Send(New ShowStationIdSettingMessage())

                Case "PREPPRINTERS"

                    ' The mapping request is sent before the panel is shown. The If below sets the
                    ' final visibility, so the result depends only on _activeScreen: a press while
                    ' the panel is open returns to the System screen.
                    WeakReferenceMessenger.Default.Send(New GetPrepPrinterMappingMessage())
                    HeaderText = TT_SYSTEM
                    HeaderVisible = True
                    SystemVisible = True
                    PrepPrintersVisible = Not PrepPrintersVisible
                    If _activeScreen = eScreens.PrepPrinters Then
                        PrepPrintersVisible = False
                        _activeScreen = eScreens.System
                    Else
                        PrepPrintersVisible = True
                        _activeScreen = eScreens.PrepPrinters
                    End If

                ' The debug log does not toggle; every press shows it again.
                Case "SHOWDEBUGLOG"
                    HeaderText = TT_SYSTEM
                    DebugLogVisible = True
                    HeaderVisible = True
                    SystemVisible = True
                    _activeScreen = eScreens.DebugLog

                Case "SHOWEVENTPRICING"
                    HeaderText = TT_SYSTEM
                    HeaderVisible = True
                    SystemVisible = True
                    EventPricingVisible = Not EventPricingVisible
                    ' Same toggle rule as PREPPRINTERS: the If decides the final visibility from
                    ' _activeScreen.
                    If _activeScreen = eScreens.EventPricing Then
                        EventPricingVisible = False
                        _activeScreen = eScreens.System
                    Else
                        EventPricingVisible = True
                        _activeScreen = eScreens.EventPricing
                    End If
                    ' When the panel has just been closed, the method returns here so pricing is
                    ' loaded only when the panel opens.
                    If Not EventPricingVisible Then Return
                    GetEventPricing()
                Case "SHOWMENUITEMCOUNTERS"
                    ' Counters are loaded before the toggle, so the request is made even on the
                    ' press that closes the panel.
                    Await GetMenuItemCounters()
                    HeaderText = TT_MENUITEMCOUNTERS
                    HeaderVisible = True
                    SystemVisible = True
                    If _activeScreen = eScreens.MenuItemCounters Then
                        _activeScreen = eScreens.System
                        MenuItemCountersVisible = False
                    Else
                        _activeScreen = eScreens.MenuItemCounters
                        MenuItemCountersVisible = True
                    End If

                Case "NEWMENUITEMCOUNTER"
                    NewMenuItemCounterVisible = True

                Case "NEWMENUITEMCOUNTERCANCEL"
                    NewMenuItemCounterVisible = False

                ' Shows the clear confirmation; both ids below close it.
                Case "SHOWCLEARMENUITEMCOUNTERSCONFIRM"
                    ClearMenuItemCountersVisible = True
                Case "CLEARMENUITEMCOUNTERS"
                    ClearMenuItemCountersVisible = False
                Case "CLEARMENUITEMCOUNTERSCANCEL"
                    ClearMenuItemCountersVisible = False

                Case "SHOWWINDOWSSTARTUP"

                    ' check if enabled and set the property to display the correct text
                    WindowsStartupEnabled = If(rk.GetValue("ZenraRex", 0) <> "0", True, False)

                    ' The enabled flag is read before the panel is shown, so the text matches the
                    ' stored value when it opens.
                    HeaderText = TT_WINDOWSSTARTUP
                    HeaderVisible = True
                    SystemVisible = True
                    ' Same toggle rule as PREPPRINTERS: the If decides the final visibility from
                    ' _activeScreen.
                    WindowsStartupVisible = Not WindowsStartupVisible
                    If _activeScreen = eScreens.WindowsStartup Then
                        WindowsStartupVisible = False
                        _activeScreen = eScreens.System
                    Else
                        WindowsStartupVisible = True
                        _activeScreen = eScreens.WindowsStartup
                    End If

                Case "CASHDRAWERSETTINGS"
                    ' get the setting
                    GetDrawerStartAmountSettings()
                    HeaderText = TT_CASHDRAWERSETTINGS
                    HeaderVisible = True
                    SystemVisible = True
                    CashDrawerSettingsVisible = Not CashDrawerSettingsVisible
                    If _activeScreen = eScreens.CashDrawerSettings Then
                        CashDrawerSettingsVisible = False
                        _activeScreen = eScreens.System
                    Else
                        CashDrawerSettingsVisible = True
                        _activeScreen = eScreens.CashDrawerSettings
                    End If

                Case "DRAWERSTARTAMOUNTENABLEDISABLE"
                    ' enable/disable drawer start amount prompt is displayed
                    EnableDisableDrawerStartAmountPrompt()
                    ' Re-entering with CASHDRAWERSETTINGS reloads the changed setting. Since
                    ' _activeScreen is usually CashDrawerSettings at this point, that call closes
                    ' the panel, so the two lines after it reopen it.
                    Await MainButtonClicked("CASHDRAWERSETTINGS")
                    CashDrawerSettingsVisible = True
                    _activeScreen = eScreens.CashDrawerSettings

                ' The startup panel stays open while the flag flips, so the user sees the new
                ' state at once.
                Case "WINDOWSSTARTUPENABLEDISABLE"
                    HeaderText = TT_SYSTEM
                    HeaderVisible = True
                    SystemVisible = True
                    WindowsStartupVisible = True
                    _activeScreen = eScreens.WindowsStartup
                    WindowsStartupEnabled = Not WindowsStartupEnabled

                Case "SHUTDOWNPOS"
                    ' need to shutdown the pos application
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage() With {.ShutdownType = eShutDown.CloseApp})

                Case "REBOOTWINDOWS"
                    ' shutdown windows and then reboot
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage() With {.ShutdownType = eShutDown.RebootWindows})

                Case "SHUTDOWNWINDOWS"
                    ' shutdown windows
                    WeakReferenceMessenger.Default.Send(New ShutdownMessage() With {.ShutdownType = eShutDown.ShutdownWindows})

                Case "EXTERNALAPP1"
                    ' Launches the configured command, then leaves the manager on the logo.
                    Process.Start(ExternalApp1Command)
                    ' go back to the logo
                    ShowLogo()

                Case "EXTERNALAPP2"
                    ' Same as EXTERNALAPP1 with the second configured command.
                    Process.Start(ExternalApp2Command)
                    ' go back to the logo
                    ShowLogo()

                Case "EXTERNALAPP3"
                    ' Same as EXTERNALAPP1 with the third configured command.
                    Process.Start(ExternalApp3Command)
                    ' go back to the logo
                    ShowLogo()
                Case "SHOWTHEME"
                    ' show the theme selector
                    ShowLogo()
                    ' The theme window is requested through the messenger first; the main window
                    ' then hides the manager and shows the theme view.
                    WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage() With {.LazyLoadWindowType = LazyLoadWindowType.Theme})
                    ' hide the manager screen
                    ServiceReferences.MainWindowRef().ManagerVisible = False
                    ServiceReferences.MainWindowRef().ThemeVisible = True
                Case "FINISHED"
                    ShowLogo()
                    ' Leaving the manager asks for the orders to be loaded again before the
                    ' manager screen is hidden.
                    WeakReferenceMessenger.Default.Send(New GetOrdersMessage())
                    ' hide the manager screen
                    ServiceReferences.MainWindowRef().ManagerVisible = False
                Case Else
                    ' Unknown ids do nothing beyond the hiding done at the top.
                    Return
            End Select

        Catch ex As Exception
            ' The exception is only logged, so the caller never learns that the press failed.
            WriteErrorLog(ex)
        End Try

    End Function

#End Region

End Class
