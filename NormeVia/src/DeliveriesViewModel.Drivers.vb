' Loads the drivers list with translated labels and tracks which driver is selected. For that
' driver it either fetches the deliveries awaiting check-in or shows the delivery app device code.
' It can also hand a single delivery over to the settle screen. SelectedDriverID, set by
' DriverSelected, is read by GetActiveDriverDeliveries, so the selection must be made before the
' deliveries are fetched. Every method logs its exceptions instead of rethrowing them.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports CloudClients
Imports CommunityToolkit.Mvvm.ComponentModel
Imports SettingsHelpers
Imports Xamarin.Forms

Partial Public Class DeliveriesViewModel
    Inherits ViewModels.Base.BaseViewModel


    ''' <summary>
    ''' Fetches the five labels first so DriversList can build its display text in the local
    ''' language; if any step throws, Drivers keeps its previous collection.
    ''' </summary>
    Public Async Function GetDrivers() As Task
        Try
            Dim wOut As String = Await Dataservice.GetLocalTranslation("Out", 99)
            Dim wOrdersThisTrip As String = Await Dataservice.GetLocalTranslation("Orders This Trip", 99)
            Dim wOrdersToday As String = Await Dataservice.GetLocalTranslation("Orders Today", 99)
            Dim wAverageOrder As String = Await Dataservice.GetLocalTranslation("Average Order", 99)
            Dim wAverageDuration As String = Await Dataservice.GetLocalTranslation("Average Duration", 99)

            Drivers = New ObservableCollection(Of DriverInfo)(Await HttpClient.DriversList(_clockedInDriversOnly, DriverPermissionId, VatTax, wOut, wOrdersThisTrip, wOrdersToday, wAverageOrder, wAverageDuration))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DriverSelected(userId As Integer) As Task

        Try

            ' Tapping the selected driver again clears the selection: with 5 selected, tapping 5
            ' gives 0, while tapping 7 gives 7.
            SelectedDriverID = If(SelectedDriverID = userId, 0, userId)

            ' With no selection (0) or no matching user, the name falls back to "driver".
            SelectedDriverName = Dataservice.Users.Where(Function(f) f.UserId = SelectedDriverID).Select(Function(s) s.FullNameFirstLast).DefaultIfEmpty("driver").FirstOrDefault
            SelectedDriverInfo = Drivers.Where(Function(w) w.UserInfo.UserId = userId).FirstOrDefault
            ' With no matching user, a new random GUID is used, so this string is never empty.
            SelectedDriverGuid = Dataservice.Users.Where(Function(w) w.UserId = SelectedDriverID).Select(Function(s) s.RowGuid).DefaultIfEmpty(Guid.NewGuid).FirstOrDefault.ToString

            ' Cleared first so a previous driver's message does not remain when no new one is
            ' built below.
            DeliveryAppDeviceCodeMessage = String.Empty
            If DeliveryAppEnabled Then
                ' Refreshes the registrations before the device code lookup further down.
                Await GetDeliveryAppRegistrations()
            End If

            If CheckInVisible Then
                Await GetActiveDriverDeliveries()
            Else
                If DeliveryAppEnabled Then
                    SelectedDriverDeliveryAppCode = GetSelectedDeviceCode()
                    ' A code of 0 means no device is assigned, so the message names the driver
                    ' instead of showing a code.
                    DeliveryAppDeviceCodeMessage = If(SelectedDriverDeliveryAppCode = 0,
                        TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO & " " & SelectedDriverName,
                        TT_DELIVERYAPPMOBILEDEVICECODE & " " & SelectedDriverDeliveryAppCode.ToString)

                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function GetActiveDriverDeliveries() As Task
        Try
            Dim list = Await HttpClient.CheckInDeliveriesList(VatTax, _deliveryAlertMinutes, SelectedDriverID,
                OpenClosedButtonIsClosed, TT_BALANCEDUE, TT_ORDER, TT_HOURS, TT_DAYS,
                Dataservice.DeliveryMapSettings.DeliveryMapDistanceLimit, DeliveryCheckInSettleButton, DeliveryCheckInSettleCashButton, OpenClosedButtonIsClosed)
            DriverActiveDeliveries = New List(Of OpenDelivery)(list)

            ' Check In All is enabled only when at least one delivery is listed.
            CheckInAllButtonEnabled = DriverActiveDeliveries.Count > 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Records the order, updates its statuses, then resets and loads the settle screen, shows it
    ''' and resets this view; if a step throws, the later steps are skipped.
    ''' </summary>
    Private Async Function CheckInButtonSettle(orderId As Integer) As Task
        Try
            SelectedDeliveryOrderId = orderId
            SetCallCenterOrderStatus(orderId)
            Await HttpClient.UpdateDeliveryStatus(orderId, 2)

            ServiceReferences.SettleScreenRef.StartOver()
            Await ServiceReferences.SettleScreenRef.LoadOrder(SelectedDeliveryOrderId, CurrentUser.UserId, 1, False, 0, False, False)
            ServiceReferences.MainWindowRef.SettleVisible = True
            Await StartOver(True)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
