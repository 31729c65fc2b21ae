' Turns a customer address into a "lat,lng" string by calling a geocoding JSON endpoint and
' deserializing the reply into the nested Geo* classes below. The key comes from the
' DeliveryMapSettings that GetDeliveryMapSettings builds. A non-OK status, an empty result list, a
' network error or a Nothing settings object all yield "GEOCODE ERROR" rather than an exception.
Imports System.Globalization
Imports System.Net
Imports System.Web
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Public Class _googleGeocode
    Public Shared Function GetCoordinates(customerAddress As String, deliveryMapSettings As DeliveryMapSettings) As String
        Try
            Dim latitude As String = String.Empty
            latitude = "GEOCODE ERROR"
            Using wc = New WebClient()
                ' ParseQueryString on an empty string gives a collection whose ToString
                ' URL-encodes each value, so spaces and commas in the address are escaped in the
                ' query.
                Dim values = HttpUtility.ParseQueryString(String.Empty)
                values("address") = customerAddress
                values("sensor") = "false"
                values("key") = deliveryMapSettings.GoogleMapsGeocodingApiKey
                ' The host is taken from an environment variable when it is set, otherwise from
                ' the built-in default.
                Dim url = New UriBuilder(If(Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL"), "https://maps.google.com") & "/maps/api/geocode/json") With {
                    .Query = values.ToString()
                }
                Dim jsonData As Byte() = wc.DownloadData(url.ToString())
                Dim data As GeoResponse = JsonConvert.DeserializeObject(Of GeoResponse)(Text.Encoding.UTF8.GetString(jsonData))
                If String.Equals("ok", data.Status, StringComparison.OrdinalIgnoreCase) Then
                    ' Each pass overwrites the previous value, so with several matches the last
                    ' result's coordinates are returned.
                    For i As Integer = 0 To data.Results.Length - 1
                        ' Invariant culture keeps a period as the decimal separator, so 40.7128
                        ' and -74.006 give "40.7128,-74.006" even under a culture that uses
                        ' commas.
                        latitude = data.Results(i).Geometry.Location.Lat.ToString(CultureInfo.InvariantCulture) & "," & data.Results(i).Geometry.Location.Lng.ToString(CultureInfo.InvariantCulture)
                    Next
                End If
            End Using
            Return latitude
        Catch ex As Exception
            WriteErrorLog(ex)
            Return "GEOCODE ERROR"
        End Try
    End Function
End Class

Public Class GeoLocation
    Public Property Lat As Decimal
    Public Property Lng As Decimal
End Class

Public Class GeoGeometry
    Public Property Location As GeoLocation
End Class

Public Class GeoResult
    Public Property Geometry As GeoGeometry
End Class

Public Class GeoResponse
    Public Property Results As GeoResult()
    Public Property Status As String
End Class
