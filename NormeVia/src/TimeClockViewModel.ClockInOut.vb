' Starts the clock-in or clock-out step for the current user and records declared cash tips for a
' time sheet. ClockInOut asks the server whether the user is clocked in. A clocked-in user is
' either clocked out directly or sent to the cash tips declaration page. A user who is clocked out
' is clocked in under a ClockIn permission mapping, chosen by how many such mappings exist.
' SaveGratuities sends the declared cash amount with the user's non-cash tips and tipable sales,
' and both methods catch every exception and only log it.
Option Explicit On
Option Infer On
Imports System.Collections.ObjectModel
Imports LormeTia.DataServiceDTOs
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.AppCenter.Analytics
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports LormeTia


Partial Public Class TimeClockViewModel
    Inherits BaseViewModel

    Private Async Function ClockInOut() As Task

        Try

            ' The server's answer, not the local IsClockedIn flag, decides which branch runs.
            If Await HttpClient.UserIsClockedIn(CurrentUser.UserId) Then


                ' Any break with no BreakEnd blocks clock-out. The same text goes out as a
                ' snackbar and as an error notification, then the method returns without changing
                ' any state.
                If CurrentUserTimeSheet.TimeSheetBreaks.Where(Function(x) x.BreakEnd Is Nothing).Any() Then
                    Dim message = "You have an open break. Please end the break before clocking out."
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {
.Text = message,
.BackgroundColor = "goldenrod",
.TextColor = "black"
})

                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.MessageType = NotificationMessageType.Error, .Message = message, .Title = "Clock Out Error"})

                    Return
                End If

                Dim permissionClockOut As Boolean? = Dataservice.PermissionsListAll.Where(Function(x) PermissionConstants.AllowClockOutWithoutApproval = x.PermissionId).Select(Function(x) x.IsAssigned).FirstOrDefault()
                ' Not on a Boolean? keeps Nothing as Nothing, and an If treats Nothing as False.
                ' Only an assigned value of True leads straight to ClockOut. An assigned False, or
                ' no permission row at all, opens the cash tips declaration instead.
                permissionClockOut = Not permissionClockOut
                If permissionClockOut = False Then
                    Await ClockOut()
                Else
                    ' The field is prefilled with the cash tips minimum, formatted as currency,
                    ' only when both settings are on; otherwise it starts empty.
                    CashGratuityDeclarationText = If(autoPopulateCashTipsField AndAlso TimeClockDisplayTipsDeclarationSummary, FormatCurrency(CurrentUser.TipsDeclaration.CashTipsMinimum), "")
                    Await SetUser()
                    CashGratuityDeclarationErrorVisible = False
                    CashGratuityDeclarationVisible = True
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CashGratuityDeclaration})
                End If
            Else

                Dim permissionMapClockIn = Dataservice.PermissionMapListAll.Where(Function(x) x.UserId = CurrentUser.UserId AndAlso PermissionConstants.ClockIn = x.PermissionId)
                ' With zero mappings a default one is created, with one it is used directly, and
                ' with two or more the user picks one on the permission selection page.
                Select Case permissionMapClockIn.Count
                    Case = 0
                        If Await SevenShiftsVerifyScheduleEnforcement() Then

                            ' The local flag, the refresh and the clocked-in message all happen
                            ' before the server ClockIn call, so if that call fails, the failure
                            ' is only logged after they have already run.
                            Dataservice.CurrentUser.IsClockedIn = True
                            RefreshCurrentUser()

                            WeakReferenceMessenger.Default.Send(New UserClockedInOutMessage() With {.IsClockedIn = True})
                            ' The returned value is matched against PermissionMapId below and
                            ' passed to ShowCashDrawerSelect, so it serves as the new mapping's
                            ' id.
                            Dim timeSheetId = Await PosExtensions.TimeClock.TimeClock.InsertDefaultUserPermissionMap(CurrentUser.UserId)
                            ' The mapping just added is looked up in the loaded list, so that list is loaded again first.
                            Await Dataservice.GetPermissionsMap()

                            ' If no loaded mapping has that id, FirstOrDefault hands Nothing to
                            ' ClockIn.
                            Dim timeSheetPunchId = Await HttpClient.ClockIn(CurrentUser.UserId, Dataservice.PermissionMapListAll.Where(Function(x) x.PermissionMapId = timeSheetId).FirstOrDefault())

                            Await GetCurrentStatus()

                            ShowCashDrawerSelect(timeSheetId)

                            If printClockInConfirmation Then
                                PrintClockIn()
                            End If

                            HideAllScreens()
                            CurrentStatusVisible = True
                            Await Dataservice.SaveSevenShiftsTimePunch(timeSheetPunchId)

                        End If


                    Case = 1
                        If Await SevenShiftsVerifyScheduleEnforcement() Then
                            Dataservice.CurrentUser.IsClockedIn = True
                            RefreshCurrentUser()

                            WeakReferenceMessenger.Default.Send(New UserClockedInOutMessage() With {.IsClockedIn = True})
                            ' permissionMapClockIn is a deferred query, so each FirstOrDefault
                            ' filters PermissionMapListAll again; with a Count of 1 it yields the
                            ' single mapping.
                            Dim timeSheetPunchId = Await HttpClient.ClockIn(CurrentUser.UserId, permissionMapClockIn.FirstOrDefault())

                            Await GetCurrentStatus()

                            ShowCashDrawerSelect(permissionMapClockIn.FirstOrDefault.PermissionMapId)

                            If printClockInConfirmation Then
                                PrintClockIn()
                            End If

                            HideAllScreens()
                            CurrentStatusVisible = True
                            Await Dataservice.SaveSevenShiftsTimePunch(timeSheetPunchId)

                        End If

                    Case Else
                        PermissionMapListCurrentUser = New ObservableCollection(Of PermissionMapping)
                        For Each pm In permissionMapClockIn
                            PermissionMapListCurrentUser.Add(pm)
                        Next
                        ' In this branch Count is at least two, so three mappings give 3.
                        PermissionMapCountCurrentUser = If(permissionMapClockIn.Count > 0, permissionMapClockIn.Count, 1)
                        ShowPermissionSelect()
                        WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.PermissionSelection})

                End Select
            End If
        Catch ex As Exception
            ' There is no rethrow, so the caller's await completes normally.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function SaveGratuities(timeSheetId As Integer) As Task

        Try

            Dim s As New SaveGratuityTimeClockDTO
            ' CDbl converts the entered text; an empty or non-numeric value throws, the catch logs
            ' it and nothing is sent to the server.
            s.DeclaredCashTips = CDbl(CashGratuityDeclarationText)
            s.NonCashTips = CurrentUser.TipsDeclaration.NonCashTips
            s.TipableSales = CurrentUser.TipsDeclaration.TipableSales
            s.TimeSheetId = timeSheetId

            Await HttpClient.SaveGratuityTimeClock(s)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
