' Runs the background poll that keeps the pending-order badge and the order list current. The
' timer callback runs on a thread-pool thread, checks UberEatsSettings at every firing, and hands
' off to an Async Sub that awaits the count before the list.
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

    ''' <summary>
    ''' Kept in a field so the timer stays referenced. A Threading.Timer with no remaining reference
    ''' can be collected and stop firing.
    ''' </summary>
    Private _ordersTimer As Threading.Timer

    ''' <summary>
    ''' While Uber Eats is on, the inbox asks for the pending order count and the orders every 30
    ''' seconds.
    ''' </summary>
    Private Sub SetTimer()
        Try
            _ordersTimer = New Threading.Timer(Sub(state)
                                                   ' Because settings are read on each tick, turning
                                                   ' Uber Eats off stops the requests but not the
                                                   ' timer. Ticks do not wait for one another, so a
                                                   ' slow refresh can overlap the next one.
                                                   If UberEatsSettings IsNot Nothing AndAlso UberEatsSettings.UberEatsEnabled Then OrdersTimerTimer_Tick(Me, EventArgs.Empty)
                                               End Sub, Nothing, 30000, 30000)
        Catch ex As Exception
            ex.WriteErrorLog
        End Try
    End Sub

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
