' Builds a Google Directions request URL from the route properties and an API key, fetches it, and
' passes the parsed reply to DirectionsComplete listeners instead of returning it. The URL is
' built when GetDirections runs, so Origin, Destination, TravelMode, Language and any Waypoints
' must be set before that call. GetDirections reads the reply with the shared Newtonsoft
' serializer over a fresh HttpClient. The WebClient handler parses a stream with
' DataContractJsonSerializer instead.
Imports System.Net
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia


Public Class GoogleDirections
    ''' <summary>
    ''' The host comes from WELSANEX_GOOGLE_URL when that variable is set, else the public Google
    ''' host. The directions path and the four numbered placeholders are appended in either case, so
    ''' an override should hold only the scheme and host.
    ''' </summary>
    Private _baseUrl As String = If(Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL"), "https://maps.googleapis.com") & "/maps/api/directions/json?origin={0}&destination={1}&mode={2}&language={3}&sensor=false"
    Private WithEvents client As New WebClient()
    ''' <summary>
    ''' This one serializer instance is reused by every GetDirections call.
    ''' </summary>
    Private serializer As New JsonSerializer()
    Public Delegate Sub DirectionsCompleteHandler(ByVal result As GoogleDirectionsResult)
    Public Delegate Sub TestEventHandler(ByVal r As GoogleDirectionsResult)
    Public Event DirectionsComplete As DirectionsCompleteHandler
    Public Event TestEvent As TestEventHandler
    Public Property Origin As String
    Public Property Destination As String
    Public Property Waypoints As List(Of String)
    Public Property OptimizeWaypoints As Boolean
    Public Property TravelMode As String
    Public Property Language As String = "en"

    ''' <summary>
    ''' Raised only when the read finished without error, so a failed request never reaches
    ''' DirectionsComplete listeners.
    ''' </summary>
    Public Sub client_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs) Handles client.OpenReadCompleted
        Try
            If e.Error Is Nothing Then
                Dim resultStream As Stream = e.Result
                ' Data-contract mapping is used here, while GetDirections uses Newtonsoft, so the
                ' same GoogleDirectionsResult type is filled by two different serializers.
                Dim dcjs As New DataContractJsonSerializer(GetType(GoogleDirectionsResult))
                Dim result As GoogleDirectionsResult = DirectCast(dcjs.ReadObject(resultStream), GoogleDirectionsResult)
                RaiseEvent DirectionsComplete(result)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Listeners get the parsed reply through DirectionsComplete; any exception ends the call
    ''' without raising it.
    ''' </summary>
    Public Async Function GetDirections(ByVal apiKey As String) As Task
        ' A null route property becomes an empty string, and each value is percent-escaped, so an
        ' Origin of "New York" is sent as "New%20York".
        Try
            ' Placeholders are filled in order: Origin, Destination, TravelMode, Language.
            Dim url As String = String.Format(_baseUrl & "&key=" & apiKey, Uri.EscapeDataString(If(Origin, String.Empty)), Uri.EscapeDataString(If(Destination, String.Empty)), Uri.EscapeDataString(If(TravelMode, String.Empty)), Uri.EscapeDataString(If(Language, String.Empty)))
            ' A null or empty list adds no waypoints parameter.
            If Waypoints IsNot Nothing AndAlso Waypoints.Count > 0 Then
                Dim waypointsText As String = ""
                Dim arr As String() = Waypoints.ToArray()
                Dim points As String = String.Join("|", arr)
                waypointsText &= "&waypoints={0}" & points
                ' The {0} ahead of the joined points takes the optional prefix, e.g. ["A","B"]
                ' with optimizing gives "&waypoints=optimize:true|A|B".
                waypointsText = If(OptimizeWaypoints, String.Format(waypointsText, "optimize:true|"), String.Format(waypointsText, ""))
                url += waypointsText
            End If

            ' A new HttpClient is created and disposed on each call, so no connection state
            ' carries over between requests.
            Using _client As New HttpClient
                Using response As HttpResponseMessage = Await _client.GetAsync(New Uri(url))
                    Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                        Using sr = New StreamReader(stream)
                            Using reader = New JsonTextReader(sr)
                                ' The reply is deserialized straight from the response stream
                                ' through the JSON reader, without first loading the whole body as
                                ' a string.
                                Dim result As GoogleDirectionsResult = serializer.Deserialize(Of GoogleDirectionsResult)(reader)
                                ' Listeners run inside the Using blocks, before the response and
                                ' its stream are disposed.
                                RaiseEvent DirectionsComplete(result)
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Function
End Class
