' Reads time card and schedule text from the server and handles clocking in through a chosen
' permission mapping. GetTimeCard and GetSchedule both write their result into TimeCardReportText,
' so whichever finishes last sets the shown text. PermissionButtonClicked checks schedule
' enforcement first, then clocks in, refreshes status, notifies listeners and saves the punch.
' Each method logs any exception and does not rethrow it.
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Partial Public Class TimeClockViewModel : Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' make url and query the server for seven shifts time card report
    ''' </summary>
    Private Async Function GetTimeCard() As Task

        Try
            Dim timecardclockDTO0 As New TimeCardTimeClockDTO
            With timecardclockDTO0
                ' The week start comes from the numeric setting read at call time.
                .BusinessWeekStartDay = Await GetNumericSetting("BusinessWeekStartDay")
                .UserId = CurrentUser.UserId
                .UserFullName = CurrentUser.FullNameFirstLast
                .Title = TT_TIMECARD
                .StartDate = Date.MinValue
                .EndDate = Date.MinValue
            End With

            TimeCardReportText = Await HttpClient.TimeClockTimeCard(timecardclockDTO0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function GetSchedule() As Task

        Try
            ' Uses the stored businessWeekStartDay field rather than reading the setting again as
            ' GetTimeCard does.
            TimeCardReportText = Await HttpClient.ScheduleByUser(businessWeekStartDay, CurrentUser.UserId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function PermissionButtonClicked(permissionMapId As Integer) As Task


        Try

            Dim punchallowed As Boolean = Await SevenShiftsVerifyScheduleEnforcement()
            ' A refused punch ends the method before any clock-in request is sent.
            If punchallowed = False Then
                Exit Function
            End If

            ' If no mapping has this id, the result is Nothing.
            Dim permissionmapping = Dataservice.PermissionMapListAll.Where(Function(p) p.PermissionMapId = permissionMapId).FirstOrDefault

            ' The returned break sheet id is kept for saving the punch at the end.
            Dim breaksheetid As Integer = Await HttpClient.ClockIn(CurrentUser.UserId, permissionmapping)

            Await GetCurrentStatus()


            WeakReferenceMessenger.Default.Send(Of UserPermissionUpdatedMessage)(New UserPermissionUpdatedMessage With {.UserId = permissionmapping.UserId})
            WeakReferenceMessenger.Default.Send(Of RefreshCurrentUserMessage)(New RefreshCurrentUserMessage)
            PermissionSelectVisible = False

            ShowCashDrawerSelect(permissionMapId)
            If printClockInConfirmation Then
                PrintClockIn()
            End If
            WeakReferenceMessenger.Default.Send(Of StandardMessages.XamarinPopAsyncMessage)(New StandardMessages.XamarinPopAsyncMessage)

            ' The punch is saved only after the page pop message has been sent.
            Await Dataservice.SaveSevenShiftsTimePunch(breaksheetid)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function


End Class
