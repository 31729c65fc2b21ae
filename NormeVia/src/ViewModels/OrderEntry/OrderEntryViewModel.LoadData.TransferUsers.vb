' Builds the list of users an order can be transferred to, sorted by first name. The order's own
' user is left out, and a user is added only when the order's user has cross-edit permission. When
' only clocked-in servers are shown, it also keeps only users the remote service reports as
' clocked in.
Imports Nordevex.CloudClient

Imports LormeTia.Enums
Imports System.Collections.Generic
Imports System.Collections.Concurrent
Imports PosExtensions.Utilities.MiscUtilities
Imports LormeTia

Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel
    Public Async Function GetUsersTransfer() As Task
        Try
            Dim usersTransfer = New List(Of LormeTia.User)
            For Each transferUser As User In Dataservice.Users
                Dim isNotCurrentUser = transferUser.UserId <> CurrentOrderInfo.UserId
                ' True when any permission map entry for the order's user points at a permission
                ' whose AllowCrossEdit is set; a null AllowCrossEdit counts as false.
                Dim hasModifyPerms = Dataservice.PermissionMapListAll.Where(Function(x) x.UserId = CurrentOrderInfo.UserId AndAlso Dataservice.PermissionsListAll.Any(Function(p) p.PermissionId = x.PermissionId AndAlso p.AllowCrossEdit.GetValueOrDefault)).Count > 0
                If isNotCurrentUser AndAlso hasModifyPerms Then
                    If displayOnlyClockedInServers Then
                        ' Each clocked-in check is awaited in turn, making one remote call per
                        ' candidate.
                        If Await HttpClient.UserIsClockedIn(transferUser.UserId) Then
                            usersTransfer.Add(transferUser)
                        End If
                    Else
                        usersTransfer.Add(transferUser)
                    End If
                End If
            Next
            usersTransfer = usersTransfer.OrderBy(Function(x) x.FirstName).ToList()
            Me.UsersListTransfer = New List(Of LormeTia.User)(usersTransfer)
        Catch ex As Exception
            ' On failure the previous UsersListTransfer stays in place, because it is assigned
            ' only after the whole list is built.
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
