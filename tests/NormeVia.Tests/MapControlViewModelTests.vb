Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The delivery map (MapControlViewModel) that the deliveries' send-out asks for a driver's route:
''' Google's directions (its stand-in, stubs/TwilioGoogle) from the store through the orders'
''' stops and back, the stops taken nearest first, the directions of each leg, and the map with a
''' numbered marker where each leg starts.
''' </summary>
<Collection("Desktop")>
Public Class MapControlViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Route_TakesTheNearestStopFirstAndGivesEachLegsDirectionsAndTheMap() As Task
        Dim port = FreePort()
        Dim google = Global.TwilioGoogle.TwilioGoogleService.Build({"--TwilioGoogle:Port=" & port})
        Await google.StartAsync()
        Dim urlBefore = Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL")
        Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", "http://127.0.0.1:" & port)
        Try
            Store.DeliveryMapSettings.GoogleMapsStartAddressCoordinates = "43.65,-79.38"
            Store.DeliveryMapSettings.GoogleMapsTravelMode = "driving"
            Dim map = Await Open(Function() New MapControlViewModel())
            ' Order 7 is 0.02 degrees of longitude east of the store, order 8 half as far.
            Dim stops As New List(Of GoogleMapsAddressInfo) From {
                New GoogleMapsAddressInfo With {.OrderId = 7, .CustomerName = "Far", .Phone = "", .AddressStreet = "200 Main St", .OrderTotal = 20, .Geocode = "43.65,-79.36"},
                New GoogleMapsAddressInfo With {.OrderId = 8, .CustomerName = "Near", .Phone = "", .AddressStreet = "100 Main St", .OrderTotal = 10, .Geocode = "43.65,-79.37"}}

            Await map.GoogleMapsMakeRoute(2, "Sam", 0, stops)

            Assert.Equal("8,7,", map.GetOrderIdFromWaypointOrder())
            ' 0.01 degrees of longitude at 43.65 degrees north: 0.8 km.
            Assert.Contains("Head to 43.65,-79.37 (0.8 km", map.GetTripInst(8))
            Assert.Contains("Head to 43.65,-79.36 (0.8 km", map.GetTripInst(7))
            Assert.Contains("Head to 43.65,-79.38 (1.6 km", map.GetDirectionsBackHome())
            Assert.Contains("/maps/api/staticmap?", map.MapImage)
            Assert.Contains("&markers=label:1%7C43.65,-79.38&markers=label:2%7C43.65,-79.37&markers=label:3%7C43.65,-79.36", map.MapImage)
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_GOOGLE_URL", urlBefore)
            google.StopAsync().Wait()
        End Try
    End Function

End Class
