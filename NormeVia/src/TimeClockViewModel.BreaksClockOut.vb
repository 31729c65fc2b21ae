' Runs the current user's time clock actions: starting and ending a break, saving a cash drawer,
' and clocking out. Each action calls the HTTP client with an id taken from CurrentUserTimeSheet
' or CurrentUser. It then awaits GetCurrentStatus and broadcasts messages through
' WeakReferenceMessenger so that other views can react. Every exception is written to ErrorLog and
' swallowed, so callers never see a failure; ClockOut shows one only by returning 0.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Xamarin.Forms
Imports Microsoft.VisualBasic
Partial Public Class TimeClockViewModel : Inherits ViewModels.Base.BaseViewModel

#Region "Time Clock Commands"


    Private Async Function StartBreak() As Task
        Try
            Await HttpClient.StartBreak(CurrentUserTimeSheet.TimeSheetID)
            Await GetCurrentStatus()
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Break started", .BackgroundColor = "darkgreen", .TextColor = "white"})

            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = "Break started", .MessageType = NotificationMessageType.Warning, .Title = "Time Clock Notification"})
            ' The shift-scheduling call runs only after the server break is recorded and the
            ' status is refreshed, and it is skipped when SevenShiftsEnabled is off.
            If SevenShiftsSettings.SevenShiftsEnabled Then
                Await Dataservice.SevenShiftsStartBreak(CurrentUserTimeSheet)

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function EndBreak() As Task
        Try


            ' Ends the first break on the sheet that has no BreakEnd. If no break is open, First
            ' throws, the catch logs it, and no refresh or message follows.
            Await HttpClient.EndBreak(CurrentUserTimeSheet.TimeSheetBreaks.Where(Function(x) Not x.BreakEnd.HasValue).Select(Function(x) x.BreakId).First)
            Await GetCurrentStatus()
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Break ended", .BackgroundColor = "darkgreen", .TextColor = "white"})
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = "Break ended", .MessageType = NotificationMessageType.Information, .Title = "Time Clock Notification"})
            If SevenShiftsSettings.SevenShiftsEnabled Then
                Await Dataservice.SevenShiftsEndBreak(CurrentUserTimeSheet)

            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function SaveCashDrawer(cashDrawerId As Integer) As Task
        Try
            Await HttpClient.SaveCashDrawer(cashDrawerId, _CurrentUserTimeSheet.TimeSheetID)
            Await GetCurrentStatus()
            ' Hides every screen before turning the status view back on, so the status view is the
            ' only one left visible.
            HideAllScreens()
            CurrentStatusVisible = True

            WeakReferenceMessenger.Default.Send(New UpdateUserCashDrawerMessage())

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ClockOut() As Task(Of Integer)
        Try
            ' Formats the local time, for example as 2:05 PM. The notification is sent before the
            ' server clock-out, so it appears even if that call fails.
            Dim sDate = Microsoft.VisualBasic.Strings.Format(Microsoft.VisualBasic.DateAndTime.Now, "h:mm tt")
            Dim message As New NotificationMessageInfo With {.MessageType = NotificationMessageType.Information}
            message.Message = CurrentUser.FullNameFirstLast & " " & TT_CLOCKEDOUTAT & " " & sDate
            message.Title = TT_CLOCKOUT
            WeakReferenceMessenger.Default.Send(message)
            Dim timeSheetId As Integer = Await HttpClient.ClockOut(CurrentUser.UserId, 0)
            Await HttpClient.UpdateTimeSheetLaborCost(timeSheetId, overtimeHours1, overtimeHoursRate1, overtimeHours2, overtimeHoursRate2)
            If printClockOutConfirmation Then
                Await PrintClockOut()
            End If
            ' The server liability report also needs serverBanking. The driver report below needs
            ' only printClockOutBankReport and the driver permission.
            If serverBanking AndAlso printClockOutBankReport AndAlso
                CurrentUserTimeSheet.PermissionId = ServerPermissionId Then
                Await GetServerLiabilityReport()
            End If
            If printClockOutBankReport AndAlso CurrentUserTimeSheet.PermissionId = DriverPermissionId Then
                Await GetDriverLiabilityReport()
            End If

            Await GetCurrentStatus()

            ' The messages go out in this order: refresh the user, log out, return to the root
            ' page, then announce the clocked-out state.
            WeakReferenceMessenger.Default.Send(New RefreshCurrentUserMessage)
            WeakReferenceMessenger.Default.Send(New Logout())
            WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage)
            WeakReferenceMessenger.Default.Send(New UserClockedInOutMessage() With {.IsClockedIn = False})
            Await Dataservice.SaveSevenShiftsUpdateTimePunch(timeSheetId)
            Return timeSheetId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' Reached on any exception, even one thrown after the server clock-out succeeded. For
        ' example, if printing fails after id 42 came back, the caller still gets 0.
        Return 0
    End Function


#End Region

End Class
