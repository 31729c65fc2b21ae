' Reads the time-clock settings into view-model state, sets the initial button states, and prints
' a clock-in slip. Two methods look up the current permission in Dataservice.PermissionsListAll:
' one checks whether a permission allows cash settling, and the other finds the job type for the
' slip. Each method catches its own exceptions and logs them with WriteErrorLog instead of passing
' them to the caller.
Imports System.Threading.Tasks
Imports LormeTia
Imports PosHelper
Imports Newtonsoft.Json
Imports SettingsHelpers.ErrorLog
Imports CloudClient.ApiController
Imports Xamarin.Essentials
Imports Xamarin.Essentials.Implementation
Imports mobileEntities.CloudPos
Imports Syncfusion.Data.Extensions
Imports PosExtensions.MiniReportFormat
Imports System.Linq
Imports NormeVia.ViewModels.Base
Imports LormeTia.EntityExtensions
Imports LormeTia.MobileEntities


Partial Public Class TimeClockViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Awaits each setting in turn and stores it in a field or property. If any read or conversion
    ''' throws, the error is logged and the function ends without reaching Return True, so it
    ''' returns the Boolean default, False.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            timeClockTipsDeclarationPercentage = Await GetNumericSetting("TipsDeclarationPercentage")
            autoPopulateCashTipsField = Await GetBooleanSetting("AutoPopulateCashTipsField")
            assignCashDrawers = Await GetBooleanSetting("AssignCashDrawers")
            serverBanking = Await GetBooleanSetting("ServerBanking")
            driverBanking = Await GetBooleanSetting("DriverBanking")
            printClockOutBankReport = Await GetBooleanSetting("PrintClockOutBankReport")
            printClockInConfirmation = Await GetBooleanSetting("PrintClockInConfirmation")
            printClockOutConfirmation = Await GetBooleanSetting("PrintClockOutConfirmation")
            overtimeHours1 = Await GetNumericSetting("OvertimeHours1")
            overtimeHoursRate1 = Await GetNumericSetting("OvertimeHoursRate1")
            overtimeHours2 = Await GetNumericSetting("OvertimeHours2")
            overtimeHoursRate2 = Await GetNumericSetting("OvertimeHoursRate2")
            preventOpenOrdersClockOut = Await GetBooleanSetting("PreventOpenTicketsClockOut")
            breaksEnabled = Await GetBooleanSetting("TimeClockBreaksEnabled")
            deductBreaks = Await GetBooleanSetting("TimeClockDeductBreaks")
            ' CInt rounds a fractional value to the nearest integer, with halves going to the even
            ' number, so 2.5 becomes 2 and 3.5 becomes 4.
            businessWeekStartDay = CInt(Await GetNumericSetting("BusinessWeekStartDay"))
            NumberPadInputLimit = CInt(Await GetNumericSetting("NumberPadInputLimit"))
            TimeClockDisplayTipsDeclarationSummary = Await GetBooleanSetting("DisplayTipsDeclarationSummary")
            TimeClockEnforceMinimumCashTipsDeclaration = Await GetBooleanSetting("EnforceMinimumCashTipsDeclaration")

            DriverReportButtonVisible = False
            ' The If expression gives the same value as assignCashDrawers itself, so the
            ' cash-drawers button is shown exactly when drawer assignment is on.
            CashDrawersButtonVisible = If(assignCashDrawers, True, False)
            ClockInOutButtonIcon = "M20.834,8.037L9.641,14.5c-1.43,0.824-1.43,2.175,0,3l11.193,6.463c1.429,0.826,2.598,0.15,2.598-1.5V9.537C23.432,7.887,22.263,7.211,20.834,8.037z"
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the permission with this id has both AllowCashSale and AllowSettle
    ''' set. Any exception is logged and gives False, for example one raised while reading a missing
    ''' match.
    ''' </summary>
    Private Function UserCanSettleCashByPermissionId(permissionId As Integer) As Boolean
        Dim userCanCashOut As Boolean
        Try
            ' FirstOrDefault takes the first permission whose id matches.
            Dim userPermission As Permission = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = permissionId).FirstOrDefault
            userCanCashOut = userPermission.AllowCashSale And userPermission.AllowSettle
        Catch ex As Exception
            WriteErrorLog(ex)
            userCanCashOut = False
        End Try

        Return userCanCashOut

    End Function

    Private Sub ShowPermissionSelect()
        Try
            PermissionSelectVisible = True
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each of the eleven screen-visibility properties to False, so no time-clock panel stays
    ''' shown.
    ''' </summary>
    Private Sub HideAllScreens()
        Try
            CurrentStatusVisible = False
            ScheduleVisible = False
            CashDrawersVisible = False
            BankReportVisible = False
            TimeCardVisible = False
            NonCashGratuitiesVisible = False
            DriverReportVisible = False
            PermissionSelectVisible = False
            ClockOutMessageVisible = False
            ReportVisible = False
            CashGratuityDeclarationVisible = False
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the clock-in slip as plain text, one report line at a time, and sends it to
    ''' PrintMiniReport under the title "Clock In".
    ''' </summary>
    Private Sub PrintClockIn()
        Try

            ' jobType is the Permission1 text of the current timesheet's permission. It is Nothing
            ' when no permission has that id.
            Dim jobType As String = Dataservice.PermissionsListAll.Where(Function(x) x.PermissionId = CurrentUserTimeSheet.PermissionId).Select(Function(x) x.Permission1).FirstOrDefault
            Dim reportText As String = String.Empty
            reportText &= MiniReportHeader(Dataservice.MiniReportHeaderText, TT_EMPLOYEECLOCKIN) & Environment.NewLine
            reportText &= ExpandLineRpt("   " & CurrentUser.FullNameFirstLast, TT_UserId & " " & CurrentUser.UserId.ToString) & Environment.NewLine
            reportText &= ExpandLineRpt("   " & TT_JOBTYPE.ToString, jobType) & Environment.NewLine & Environment.NewLine & Environment.NewLine
            reportText &= CenterLineRpt((TT_CLOCKEDINSINCE)) & Environment.NewLine
            ' The time printed is the device's local time when the slip is built, not a time read
            ' from the timesheet.
            reportText &= CenterLineRpt(Microsoft.VisualBasic.Strings.FormatDateTime(Microsoft.VisualBasic.DateAndTime.Now)) & Environment.NewLine & Environment.NewLine & Environment.NewLine
            reportText &= CenterLineRpt((TT_CLOCKOUTATENDOFSHIFT)) & Environment.NewLine
            PrintMiniReport(reportText, "Clock In")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

End Class
