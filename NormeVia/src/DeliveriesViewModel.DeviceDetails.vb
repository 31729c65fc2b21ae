' Compiled only without DISPATCHER, it adds device and check-in handlers to the deliveries view
' model: loading registrations behind a wait status, selecting a device and then its static map,
' and cancelling a delivery before reloading the lists.
#If (Not DISPATCHER) Then
Imports LormeTia
Imports SettingsHelpers
Imports Xamarin.Forms
Imports CloudClient

Partial Public Class DeliveriesViewModel
    Inherits ViewModels.Base.BaseViewModel

#Region "Device Details"

#Region "Device Details - State Machine Path"


    '---Device
    Private Async Function GetAllDevices() As Task
        Try
            DeviceDetailsStatusError = String.Empty
            DeviceDetailsStatusVisible = True
            DeviceDetailsStatus = TT_PLEASEWAIT
            Await GetDeliveryAppRegistrations()
            ' The selection resets to 0 only after registrations load; on failure the status stays
            ' visible and shows the exception message.
            SelectedDeviceCode = 0
            GetAllDevicesPleaseWaitVisible = False
            DeviceDetailsStatusVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            DeviceDetailsStatusError = TT_ERROR
            DeviceDetailsStatus = ex.Message
        End Try
    End Function

#End Region

    Private Async Function DeviceSelected(code As Integer) As Task
        Try
            SelectedDeviceCode = code
            Await GetStaticMap()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Function
#End Region

#Region "Check In"

    Private Async Function CheckInButtonCancel(orderId As Integer) As Task
        Try
            Await HttpClient.CancelDelivery(orderId)
            ' These reloads run only if the cancel call succeeds; any exception skips them and is
            ' only logged.
            Await GetOpenDeliveries()
            Await GetActiveDriverDeliveries()
            Await GetDrivers()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


End Class
#End If
