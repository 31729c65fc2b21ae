Imports System.Threading
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports mastercharge
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

#Region " Timer "

    Private Sub SetTimer()

    End Sub

    ''' <summary>
    ''' The count is fetched before the list, so the badge still updates when the list fetch fails.
    ''' This is an Async Sub that nothing awaits, so every exception must be caught here.
    ''' </summary>
    Private Async Sub OrdersTimerTimer_Tick(sender As Object, e As EventArgs)

        Try

            Await GetOrderCount()

            Await GetOrders()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

End Class
