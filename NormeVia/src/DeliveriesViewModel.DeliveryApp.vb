' Handles registering a driver's delivery app device, showing a device's GPS history and removing
' registrations. Registration first checks the entered code with the delivery service. Only when
' that check passes does it save through HttpClient and reload the registration list. GPS history
' is fetched by the selected device code, and each point is reverse-geocoded and given a marker
' number. Errors are logged, and the user sees them either as a NotificationMessageInfo sent
' through WeakReferenceMessenger or through the DeviceDetailsStatus properties.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports MobileEntities.Models
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    Private Async Function SaveDeliveryAppRegistration() As Task
        Try
            ' The record is saved only after the service accepts the code. A failed check sends
            ' the invalid-code notification instead.
            Dim success = Await VerifyCode()
            If success Then
                Dim appRegistration As New DeliveryAppRegistration
                appRegistration.DriverId = NewDeviceRegistrationSelectedDriverId
                appRegistration.TimeStamp = Now
                ' If CInt cannot convert the code, the exception goes to the Catch, which only
                ' logs it and leaves the panel open.
                appRegistration.Code = CInt(NewDeviceVerificationCode)
                Await HttpClient.SaveDeliveryAppRegistration(appRegistration)
                ' The list is reloaded before the panel is hidden, so the new registration is
                ' already shown when the panel closes.
                Await GetDeliveryAppRegistrations()
                NewDeviceRegistrationVisible = False
            Else
                Dim msg As New NotificationMessageInfo With {
                .Message = "Invalid verification code",
                .MessageType = NotificationMessageType.Error,
                .Title = "Error"
                }
                WeakReferenceMessenger.Default.Send(msg)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function VerifyCode() As Task(Of Boolean)
        Try
            Dim serializer = New JsonSerializer
            Dim paramstr As String = "code=" & NewDeviceVerificationCode
            paramstr = paramstr & "&driverId=" & NewDeviceRegistrationSelectedDriverId.ToString
            ' If no driver matches the id, FirstOrDefault gives Nothing, and concatenation turns
            ' that into an empty driverName.
            paramstr = paramstr & "&driverName=" & Drivers.Where(Function(x) x.UserInfo.UserId = NewDeviceRegistrationSelectedDriverId).Select(Function(x) x.UserInfo.FullNameFirstLast).FirstOrDefault()

            Dim response As HttpResponseMessage = Await deliveryServiceHttpClient.GetAsync(DeliveryServiceUrl & "api/pos/activatedevice?" & paramstr)
            ' Only status 200 counts as verified, so 201 or 204 also return False.
            Return response.StatusCode = HttpStatusCode.OK
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Dim msg As New NotificationMessageInfo With {
                .Message = "Verification code error: " & ex.Message,
                .MessageType = NotificationMessageType.Error,
                .Title = "Error"
                }
            WeakReferenceMessenger.Default.Send(msg)
            ' When an exception occurs, the caller also sends its own invalid-code notification,
            ' so the user sees two messages.
            Return False
        End Try
    End Function

    Private Async Function GetStaticMap() As Task(Of Boolean)
        Try
            DeviceDetailsStatusVisible = True
            ' The wait text stays visible until the whole list has been geocoded.
            DeviceDetailsStatus = TT_PLEASEWAIT
            DeviceDetailsStatusError = String.Empty

            Dim deviceResponse As HttpResponseMessage = Await deliveryServiceHttpClient.GetAsync(DeliveryServiceUrl & "api/pos/getdevicegps?" & "code=" & SelectedDeviceCode)
            ' A non-success status throws here, so the Catch shows the message in
            ' DeviceDetailsStatus.
            deviceResponse.EnsureSuccessStatusCode()
            Dim locations As List(Of GpsPost)

            Using deviceResult As Stream = Await deviceResponse.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(deviceResult)
                    Using reader As New JsonTextReader(sr)
                        locations = serializer.Deserialize(Of List(Of GpsPost))(reader)
                    End Using
                End Using
            End Using
            LocationHistory = New ObservableCollection(Of GpsPost)(locations)

            Dim labelId As Integer

            Dim locs As New List(Of LormeTia.DescriptionIntegerValuePair)

            If LocationHistory.Count > 0 Then
                labelId = 0
                ' The history's order decides the marker numbers: three points get "0", "1" and
                ' "2", and point 0 fills the current location fields.
                For Each loc As GpsPost In LocationHistory
                    ' Each point takes the formatted_address of the first geocoding result for its
                    ' latitude and longitude.
                    loc.Address = (Await GeocodeAddress(loc.Latitude & "," & loc.Longitude)).results(0).formatted_address
                    loc.MarkerIndex = labelId.ToString

                    If labelId = 0 Then
                        CurrentLocationAddress = loc.Address
                        CurrentLocationDriverName = loc.DriverName
                    End If
                    Dim l As New LormeTia.DescriptionIntegerValuePair With {
                    .Value = labelId,
                    .Description = loc.Latitude & "," & loc.Longitude
                }
                    locs.Add(l)

                    labelId += 1

                Next
                LocationHistoryVisible = True
            Else
                LocationHistoryVisible = False
            End If
            ' The no-results panel is shown exactly when the history list is hidden.
            LocationHistoryNoResultsVisible = Not LocationHistoryVisible
            ' The status is hidden only on success. On error it stays visible with the exception
            ' message.
            DeviceDetailsStatusVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            DeviceDetailsStatus = ex.Message
            DeviceDetailsStatusError = TT_ERROR
        End Try
    End Function

    Private Async Function RemoveDeviceRegistration(id As Integer) As Task
        Try
            Dim sql As String = "Delete From DeliveryAppRegistrations WHERE Id = " & id
            ' After the row is deleted, the registrations are reloaded so the removed entry
            ' disappears from view.
            Await HttpClient.SQLExecute(sql)

            Await GetDeliveryAppRegistrations()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
