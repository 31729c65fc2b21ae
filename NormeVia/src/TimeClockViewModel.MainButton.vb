' Routes a time clock button id to its action: show a status or report view, print the time card,
' claim a cash drawer, start or end a break, clock in or out, or leave the screen. Most view cases
' run in the same order: hide every screen, await the data load, set the header and visibility
' flags, then send a push message through WeakReferenceMessenger so the UI navigates. The cash
' drawer, finish and back paths send a pop message to close the page instead. Any exception is
' caught and logged, so callers never see a failure.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports Communitytoolkit.Mvvm
Imports Communitytoolkit.mvvm.Messaging
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports Syncfusion.XForms.Popup
Imports SettingsHelpers
Partial Public Class TimeClockViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The id is upper-cased before matching, so "schedule" and "SCHEDULE" act the same. An id with
    ''' no matching case does nothing. A null id throws inside the Try and is only logged.
    ''' </summary>
    Private Async Function MainButtonClicked(buttonId As String) As Task
        Try
            Select Case buttonId.ToUpper()
                Case "CURRENTSTATUS"
                    ' Hiding first clears flags left by the previous view, and the data is awaited
                    ' before the flag is set, so the view appears already filled.
                    HideAllScreens()
                    Await GetCurrentStatus()
                    CurrentStatusVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.CurrentStatus})
                Case "SCHEDULE"
                    HideAllScreens()
                    Await GetSchedule()
                    ReportHeaderText = TT_SCHEDULE
                    ScheduleVisible = True
                    ' ReportVisible shows the shared report frame, and the per-report flag beside
                    ' it picks which content fills that frame.
                    ReportVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.Schedule})
                Case "CASHDRAWERS"
                    HideAllScreens()
                    CashDrawersVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.CashDrawers})
                Case "BANKREPORT"
                    HideAllScreens()
                    Await GetServerLiabilityReport()
                    ReportHeaderText = TT_SERVERLIABILITIES
                    BankReportVisible = True
                    ReportVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.Schedule})
                Case "TIMECARD"
                    HideAllScreens()
                    Await GetTimeCard()
                    ReportHeaderText = TT_TIMECARD
                    TimeCardVisible = True
                    ReportVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.Schedule})
                Case "NONCASHGRATUITIES"
                    HideAllScreens()
                    Await GetNonCashGratuitiesReport()
                    ReportHeaderText = TT_NONCASHGRATUITIES
                    NonCashGratuitiesVisible = True
                    ReportVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.Schedule})
                Case "DRIVERREPORT"
                    HideAllScreens()
                    Await GetDriverLiabilityReport()
                    ReportHeaderText = TT_DRIVERLIABILITIES
                    DriverReportVisible = True
                    ReportVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.Schedule})
                Case "CLOCKINOUT"
                    HideAllScreens()
                    ' The status view is shown before the clock action runs, and this case sends
                    ' no push message.
                    CurrentStatusVisible = True
                    Await ClockInOut()
                Case "PERMISSIONSELECTCANCEL"
                    HideAllScreens()
                    PermissionSelectVisible = False
                    CurrentStatusVisible = True
                Case "PRINTTIMECARD"
                    ' The current view is kept as it is. The time card text is queued as an
                    ' unprinted job for the tablet's receipt printer. The snackbar is sent only
                    ' after the save completes, so a failed save is logged with no confirmation.
                    Dim tbp As New TabletServerPrintJob With {
                        .DocumentName = "Time Clock Report",
                        .IsPrinted = False,
                        .PrinterId = CInt(MiscUtilities.GetTabletReceiptPrinterId()),
                        .ReportText = TimeCardReportText,
                        .TimeStamp = Now
                        }
                    Await HttpClient.SaveTabletServerPrintJob(tbp)
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.BackgroundColor = "darkgreen", .TextColor = "white", .Text = "Report sent to receipt printer"})
                Case "CASHDRAWER1", "CASHDRAWER2"
                    HideAllScreens()
                    ' The drawer number is what remains after "CASHDRAWER" is removed from the
                    ' upper-cased id. For example, "cashDrawer2" becomes "CASHDRAWER2", then "2",
                    ' so SaveCashDrawer gets 2 and the message names drawer 2.
                    Await SaveCashDrawer(CInt(Replace(buttonId.ToUpper, "CASHDRAWER", "")))
                    Dim msg As String = TT_CASHDRAWER & " " & Replace(buttonId.ToUpper, "CASHDRAWER", "") & " " & TT_INUSE
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = msg, .BackgroundColor = "darkgreen", .TextColor = "white"})
                    WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
                Case "FINISHED"
                    ' A missing permission id becomes 0. If no permission matches, FirstOrDefault
                    ' on the Boolean gives False, so the Else branch runs.
                    Dim permissionId As Integer = CurrentUserTimeSheet.PermissionId.GetValueOrDefault()
                    If Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = permissionId).Select(Function(x) x.TimeClockOnly).FirstOrDefault Then
                        ServiceReferences.MainWindowRef.TimeClockVisible = False
                        Await ServiceReferences.MainWindowRef.LoginShowHide(True)
                        XamarinLogout()
                    Else
                        ' Time-clock-only users, and users who must clock in but are not clocked
                        ' in, are sent back to login and logged out. Everyone else gets refreshed
                        ' action buttons and the page is popped.
                        If CurrentUser.TimeClockMandatory = True AndAlso CurrentUser.IsClockedIn = False Then
                            ServiceReferences.MainWindowRef.TimeClockVisible = False
                            Await ServiceReferences.MainWindowRef.LoginShowHide(True)
                            XamarinLogout()
                        Else
                            WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())
                            ServiceReferences.MainWindowRef.TimeClockVisible = False
                            WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                        End If
                    End If
                Case "BACK"
                    WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
                Case "STARTBREAK"
                    Await StartBreak()
                Case "ENDBREAK"
                    Await EndBreak()
            End Select
        Catch ex As Exception
            ' The method name is passed as a tag, so logged errors can be traced to this
            ' dispatcher.
            ErrorLog.WriteErrorLog(ex, "MainButtonClicked")
        End Try
    End Function

End Class
