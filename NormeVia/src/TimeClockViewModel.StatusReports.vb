' Shows the current user's time clock status and fetches the text of several per-user reports.
' SetUser sets the bank report button, then awaits GetCurrentStatus, which loads the user's time
' sheet and switches the clock, break and cash drawer controls between the clocked-in and
' not-clocked-in states. When the tips declaration summary is enabled, SetUser then fills the
' user's tips declaration from two server totals. Each report function writes one server response
' into TimeCardReportText, and every method logs exceptions instead of rethrowing them.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CloudData.HttpClientAPI
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers
Imports System.Drawing.Printing

Partial Public Class TimeClockViewModel
    Inherits BaseViewModel

    Public Async Function SetUser() As Task
        Try

            ' The button shows when server banking is on and the user holds the server permission,
            ' or when driver banking is on and the user holds the driver permission; Or evaluates
            ' both sides.
            Me.BankReportButtonVisible = If((serverBanking = True AndAlso CurrentUser.CurrentPermissionId = ServerPermissionId) Or (driverBanking = True AndAlso CurrentUser.CurrentPermissionId = DriverPermissionId), True, False)

            StatusIsClockedInUserName = CurrentUser.FullNameFirstLast
            HideAllScreens()
            Await GetCurrentStatus()
            If TimeClockDisplayTipsDeclarationSummary Then
                Dim tipsDeclarationInfo = CurrentUser.TipsDeclaration

                tipsDeclarationInfo.TipableSales = Await HttpClient.TipDeclarationOrdersTotal(CurrentUser.UserId)
                tipsDeclarationInfo.NonCashTips = Await HttpClient.TipDeclarationNonCashTipsReceived(CurrentUser.UserId)
                tipsDeclarationInfo.TotalMinimumPercentageText = timeClockTipsDeclarationPercentage & "%"
                ' The minimum total is the configured percentage of tipable sales, rounded to two
                ' decimals, and the cash minimum is what is left after non-cash tips; for example,
                ' 200 in sales at 8 gives 200 * 8 * 0.01 = 16.00, and with 10 in non-cash tips the
                ' cash minimum is 6.00.
                tipsDeclarationInfo.TotalTipsMinimum = Microsoft.VisualBasic.Strings.FormatNumber(tipsDeclarationInfo.TipableSales * timeClockTipsDeclarationPercentage * 0.01, 2)
                tipsDeclarationInfo.CashTipsMinimum = tipsDeclarationInfo.TotalTipsMinimum - tipsDeclarationInfo.NonCashTips
            End If
            ' Any exception above skips this line, so a failed call does not show the status
            ' panel.
            Me.CurrentStatusVisible = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetCurrentStatus() As Task
        Try

            Dim isDriverWithDelivery = Await HttpClient.DriverHasDeliveries(CurrentUser.UserId)
            DriverReportButtonVisible = If(isDriverWithDelivery, True, False)
            ClockInOutButtonEnabled = True
            StatusClockedInCashDrawerText = ""
            Dim myTimeSheet As TimeSheet = Await HttpClient.UserTimeClockStatus(CurrentUser.UserId)
            ' When no time sheet comes back, the previous CurrentUserTimeSheet is kept rather than
            ' cleared.
            If myTimeSheet IsNot Nothing Then
                CurrentUserTimeSheet = myTimeSheet
            End If
            'If clocked in then isclockedout will be false
            If myTimeSheet?.IsClockedOut = Not True Then
                ' user is clocked in
                CurrentUser.IsClockedIn = True
                ClockInOutButtonText = TT_CLOCKOUT
                ClockInOutButtonIcon = "M20.834,8.037L9.641,14.5c-1.43,0.824-1.43,2.175,0,3l11.193,6.463c1.429,0.826,2.598,0.15,2.598-1.5V9.537C23.432,7.887,22.263,7.211,20.834,8.037z"
                StatusIsClockedInText = TT_CLOCKEDINAT
                StatusClockedInTimeText = CDate(myTimeSheet.ShiftStart)

                If (assignCashDrawers) Then
                    If UserCanSettleCashByPermissionId(myTimeSheet.PermissionId) Then
                        StatusClockedInCashDrawerText = TT_CASHDRAWER + " " + myTimeSheet.CashDrawerId.ToString
                    End If
                End If
                Dim hasOpenOrders As Boolean
                ' The open orders count is requested only when this setting is on; otherwise
                ' clock-out is never blocked.
                If preventOpenOrdersClockOut Then
                    hasOpenOrders = Await HttpClient.GetUserOpenOrdersCount(CurrentUser.UserId) > 0
                Else
                    hasOpenOrders = False
                End If
                If hasOpenOrders Then
                    ClockOutMessageText = TT_SETTLEVOIDORTRANSFER
                    ClockOutMessageVisible = True

                    ClockInOutButtonEnabled = False
                    ' Leaving here skips the break and cash drawer button updates below, so those
                    ' controls keep the values they had before this call.
                    Exit Function
                Else
                    ClockOutMessageVisible = False
                End If

                If breaksEnabled Then
                    ' A break without a BreakEnd is still open, so only End Break is offered until
                    ' that break is closed.
                    If myTimeSheet.TimeSheetBreaks.Where(Function(x) x.BreakEnd Is Nothing).Any Then
                        StartBreakButtonVisible = False
                        EndBreakButtonVisible = True
                    Else
                        StartBreakButtonVisible = True
                        EndBreakButtonVisible = False
                    End If
                End If

                CashDrawersButtonVisible = If(assignCashDrawers, UserCanSettleCashByPermissionId(myTimeSheet.PermissionId), False)
            Else
                ' user moved back to not clocked in
                CurrentUser.IsClockedIn = False
                ClockInOutButtonText = TT_CLOCKIN
                ClockInOutButtonIcon = "M11.166,23.963L22.359,17.5c1.43-0.824,1.43-2.175,0-3L11.166,8.037c-1.429-0.826-2.598-0.15-2.598,1.5v12.926C8.568,24.113,9.737,24.789,11.166,23.963z"
                StatusIsClockedInText = TT_NOTCLOCKEDIN
                StatusClockedInTimeText = ""
                CashDrawersButtonVisible = False
                StartBreakButtonVisible = False
                EndBreakButtonVisible = False
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetNonCashGratuitiesReport() As Task
        Try
            ' Each report function overwrites the shared TimeCardReportText, and on failure the
            ' previous text stays in place.
            TimeCardReportText = Await HttpClient.NonCashGratuitiesTimeClockReport(CurrentUser.UserId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetDriverLiabilityReport() As Task
        Try
            TimeCardReportText = Await HttpClient.DriverLiabilityReport(CurrentUser.UserId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetServerLiabilityReport() As Task
        Try
            TimeCardReportText = Await HttpClient.ServerLiabilityReport(CurrentUser.UserId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
