' Fills the Repository's cached settings, lookups and current-user state from HttpClient calls.
' Each method catches and logs its own exception, so a failed call leaves the earlier value in
' place and the caller never sees the error. SetUserAndPermissions sets the user, then that user's
' permission, then notifies listeners with RefreshCurrentUserMessage.
Imports System.ComponentModel
Imports LormeTia
Imports LormeTia.ConstantsStandard
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports Xamarin.Essentials
Imports Xamarin.Forms
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository

    Private Async Function GetBusinessDateStartTime() As Task
        Try
            BusinessDayStartTime = Await HttpClient.GetBusinessDayStartTime()
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetPriceRules() As Task
        Try
            ' The server result is copied into a new list before it is assigned.
            PriceRules =
             New List(Of PriceRule)(Await HttpClient.GetPriceRules(0, 0))
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function SetUserAndPermissions(user As User) As Task
        Try
            CurrentUser = user
            ' If the user is not already in Users, the user list is reloaded first.
            If Users.Where(Function(c) c.UserId = user.UserId).Count <= 0 Then Await GetUsers()
            ' FirstOrDefault gives Nothing when PermissionsListAll has no matching PermissionId,
            ' so both the repository and the user then hold no permission.
            CurrentPermission = PermissionsListAll.Where(Function(c) c.PermissionId = user.PermissionId).FirstOrDefault
            CurrentUser.CurrentPermission = CurrentPermission
            ' The message is sent only after both permission assignments; if any earlier step
            ' throws, no message goes out.
            WeakReferenceMessenger.Default.Send(New RefreshCurrentUserMessage)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function UpdateUserCashDrawerAssignment() As Task
        Try
            ' CurrentUser must already be set, otherwise the exception is just logged.
            CurrentUser.CashDrawerAssignment = Await HttpClient.UserCashDrawerAssignment(CurrentUser.UserId)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function UserPermissionUpdated(userId As Integer) As Task

        Try
            ' The server copy replaces CurrentUser, but the repository's CurrentPermission stays
            ' unchanged and no refresh message is sent.
            CurrentUser = Await HttpClient.UserById(userId)
            'refresh current permission  
            CurrentUser.CurrentPermission =
     PermissionsListAll.Where(Function(c) c.PermissionId = CurrentUser.PermissionId).FirstOrDefault

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(UserPermissionUpdated))
        End Try
    End Function
    Private Async Function RefreshSeatingChartDetails() As Task Implements IRepository.RefreshSeatingChartDetails
        Try
            SeatingChartDetails =
             New List(Of SeatingChartDetail)(Await HttpClient.RefreshSeatingChartDetails)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function GetAgeVerificationMethods() As Task
        Try
            AgeVerificationMethods =
             New List(Of AgeVerificationMethod)(Await HttpClient.GetAgeVerificationMethods)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetCloudServiceSettings() As Task
        Try
            CloudServiceSettings =
             Await HttpClient.GetCloudServiceSettings
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
