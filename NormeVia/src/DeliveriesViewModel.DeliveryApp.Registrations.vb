' Loads delivery app registrations, labels each with its driver's name and current location, then
' replaces the bound collection in one assignment; any failure is only logged.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers

Partial Public Class DeliveriesViewModel


    Private Async Function GetDeliveryAppRegistrations() As Task

        Try

            Dim results = Await HttpClient.GetDeliveryAppRegistrations()

            For Each reg In results

                ' FirstOrDefault gives Nothing when no loaded driver matches DriverId.
                Dim driver = Drivers.Where(Function(x) x.UserInfo.UserID = reg.DriverId).Select(Function(x) x.UserInfo.FullNameFirstLast).FirstOrDefault
                reg.DriverName = driver
                ' Lookups run one after another, one per registration.
                reg.CurrentLocation = Await GetCurrentLocation(reg.Code)

            Next

            DeliveryAppRegistrations = New ObservableCollection(Of DeliveryAppRegistration)(results)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function


End Class
