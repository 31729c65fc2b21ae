' Resolves a courier device's position to a readable street address by fetching its coordinates
' from the delivery service and reverse-geocoding them through the Google Maps geocoding API.
' GetCurrentLocation calls GeocodeAddress only for coordinates other than "0,0", and both use the
' shared deliveryServiceHttpClient. Failures are logged, and GetCurrentLocation also broadcasts an
' error notification through the messenger.
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports Xamarin.Forms

Partial Public Class DeliveriesViewModel
    Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Get current location of a courier's device
    ''' </summary>
    ''' <returns></returns>
    Private Async Function GetCurrentLocation(code As Integer) As Task(Of String)
        Try
            Dim positionString = Await deliveryServiceHttpClient.GetStringAsync($"api/pos/getcurrentlocation?code=" & code.ToString)
            ' The service reports an unlocated device as "0,0", so no geocoding request is made
            ' for it.
            Select Case positionString
                Case "0,0"
                    Return "device not located"
                Case Else
                    Dim address = Await GeocodeAddress(positionString)
                    ' Only the first match is used; a Nothing result or an empty results array
                    ' throws here and ends in the Catch below.
                    Return address.results(0).formatted_address
            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(GetCurrentLocation))
            Dim messageInfo = New NotificationMessageInfo With {
                .Message = "Error loading mobile device information. Verify that this station has internet connectivity and try again.",
                .MessageType = NotificationMessageType.Error,
                .Title = "Delivery Service Error"
            }
            WeakReferenceMessenger.Default.Send(messageInfo)
            Return "device not located"
        End Try
    End Function

    Private Async Function GeocodeAddress(coordinates As String) As Task(Of GoogleMapsReverseGeocodeInfo.Root)
        Try
            ' When set, the environment variable replaces the base host; coordinates go in
            ' unchanged, so "40.7,-74.0" becomes latlng=40.7,-74.0.
            Dim googleMapsUrl = If(Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL"), "https://maps.googleapis.com") & $"/maps/api/geocode/json?latlng={coordinates}&key={DeliveryMapSettings.GoogleMapsGeocodingApiKey}"
            Dim addressJson = Await deliveryServiceHttpClient.GetStringAsync(googleMapsUrl)
            Return JsonConvert.DeserializeObject(Of GoogleMapsReverseGeocodeInfo.Root)(addressJson)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(GeocodeAddress))
            ' Nothing tells the caller that the lookup failed.
            Return Nothing
        End Try
    End Function

End Class
