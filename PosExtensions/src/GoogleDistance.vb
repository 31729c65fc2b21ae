' Fetches travel distance and duration text from the Google Distance Matrix API, from a configured
' start point to one destination. GetDistance builds the query from the delivery map settings,
' downloads the JSON and deserializes it into DistanceResponse, whose Rows hold Elements with
' Distance and Duration items. Any exception is logged and yields Nothing.
Imports SettingsHelpers

Public Class StaticMap
End Class

Public Class GoogleDistance
    Public Shared Function GetDistance(destination As String, deliveryMapSettings As LormeTia.DeliveryMapSettings,
                                       invalidAddressText As String) As GoogleDistanceResult
        Try
            Dim result As New GoogleDistanceResult
            ' Distance starts as the caller's invalid-address text, so a response with no OK
            ' element returns that text unchanged.
            result.Distance = invalidAddressText
            result.Duration = String.Empty
            Using wc = New System.Net.WebClient()
                Dim queryString = System.Web.HttpUtility.ParseQueryString(String.Empty)

                queryString("origins") = deliveryMapSettings.GoogleMapsStartAddressCoordinates
                queryString("destinations") = destination
                queryString("mode") = deliveryMapSettings.GoogleMapsTravelMode
                queryString("language") = "en"
                queryString("sensor") = "false"
                queryString("units") = deliveryMapSettings.GoogleMapsUnits
                queryString("key") = deliveryMapSettings.GoogleMapsGeocodingApiKey
                ' When the WELSANEX_GOOGLE_URL environment variable is set, it replaces the base
                ' host. The distance matrix path is appended in either case.
                Dim uriBuilder = New UriBuilder(If(Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL"), "https://maps.googleapis.com") & "/maps/api/distancematrix/json")
                uriBuilder.Query = queryString.ToString()
                Dim resulttemp = wc.DownloadData(uriBuilder.ToString())
                Dim response As DistanceResponse =
                        Newtonsoft.Json.JsonConvert.DeserializeObject(Of DistanceResponse) _
                            (System.Text.Encoding.UTF8.GetString(resulttemp))
                If String.Equals("ok", response.Status, StringComparison.OrdinalIgnoreCase) Then
                    ' Each OK element overwrites the earlier one, so with several rows or elements
                    ' the last OK element wins.
                    For Each item In response.Rows
                        For Each subitem In item.Elements
                            If String.Equals("ok", subitem.Status, StringComparison.OrdinalIgnoreCase) Then
                                result.Distance = subitem.Distance.Text
                                result.Duration = subitem.Duration.Text
                            End If
                        Next
                    Next
                Else
                    ' A non-OK top-level status is returned as the Distance text, with Duration
                    ' left empty.
                    result.Distance = response.Status
                End If
            End Using
            Return result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for Nothing, which is distinct from the invalid-address result.
            Return Nothing
        End Try
    End Function
End Class

Public Class GoogleDistanceResult
    Public Property Distance As String

    Public Property Duration As String

    Public Property Geocode As String

End Class

''' <summary>
''' Newtonsoft matches these property names to the JSON keys without regard to case, for example
''' destination_addresses.
''' </summary>
Public Class DistanceResponse

    Public Property Destination_Addresses As String()

    Public Property Origin_Addresses As String()

    Public Property Rows As Row()

    Public Property Status As String

End Class

Public Class Row

    Public Property Elements As Element()

End Class

Public Class Element

    Public Property Distance As Item

    Public Property Duration As Item

    Public Property Status As String

End Class

Public Class Item

    Public Property Text As String

    Public Property Value As Integer

End Class
