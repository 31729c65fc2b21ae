' Drives a delivery route map. Orders are collected and sent as waypoints to a Google directions
' request. The result becomes XAML directions markup, per-order trip instructions, a printed trip
' ticket and a static map image, all of which are passed on to the deliveries view model. A caller
' runs StartNewDelivery (which clears the order list), then AddOrder for each order, then
' StartNewMap; GoogleMapsMakeRoute does all three in that order. The directions result is handled
' by googleDir_DirectionsComplete, which fills the shared arrays wpLat, wpLng and TripInstructions
' and the strings OrderIdFromWayPointOrder, DirectionsBackHome and EncodedPolyLine that GetMap,
' GetTripInstruction and MakeTripTicket later read. Button presses from the view arrive as a
' string id at MainButtonClicked and change zoom, centre, map type or travel mode before redrawing
' or asking for the route again.
Imports System.IO
Imports LormeTia
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class MapControlViewModel
    Inherits ViewModels.Base.BaseViewModel


#Region "delegates"

#End Region

#Region "Bindable Variables"

    ''' <summary>
    ''' Each bindable property raises a change notification only when the new value differs, so
    ''' setting the same value twice notifies once. The string properties compare with
    ''' String.Equals, which treats two Nothing values as equal.
    ''' </summary>
    Public Property ZoomInEnabled As Boolean
        Get
            Return _ZoomInEnabled
        End Get
        Set
            If _ZoomInEnabled = Value Then Return
            _ZoomInEnabled = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _ZoomInEnabled As Boolean


    Public Property ZoomOutEnabled As Boolean
        Get
            Return _ZoomOutEnabled
        End Get
        Set
            If _ZoomOutEnabled = Value Then Return
            _ZoomOutEnabled = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _ZoomOutEnabled As Boolean


    Public Property TravelModeText As String
        Get
            Return _TravelModeText
        End Get
        Set
            If String.Equals(_TravelModeText, Value) Then Return
            _TravelModeText = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _TravelModeText As String

    ''' <summary>
    ''' Static map type sent by GetMap; the directions handler resets it to roadmap for every new
    ''' route.
    ''' </summary>
    Public Property MapType As String
        Get
            Return _MapType
        End Get
        Set
            If String.Equals(_MapType, Value) Then Return
            _MapType = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _MapType As String


    Public Property MapTypeText As String
        Get
            Return _MapTypeText
        End Get
        Set
            If String.Equals(_MapTypeText, Value) Then Return
            _MapTypeText = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _MapTypeText As String


    ''' <summary>
    ''' Set while a directions result is being turned into markup and the map fetched; the handler
    ''' clears it on each of its exits, including the error status path and the Catch.
    ''' </summary>
    Public Property ProgressVisible As Boolean
        Get
            Return _ProgressVisible
        End Get
        Set
            If _ProgressVisible = Value Then Return
            _ProgressVisible = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _ProgressVisible As Boolean


    Public Property MainButtonCommand As System.Windows.Input.ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set
            If Object.Equals(_MainButtonCommand, Value) Then Return
            _MainButtonCommand = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _MainButtonCommand As System.Windows.Input.ICommand


    ''' <summary>
    ''' WithEvents wires googleDir_DirectionsComplete to this instance's DirectionsComplete event,
    ''' and assigning a new instance moves the handler to it.
    ''' </summary>
    Public WithEvents googleDirections As New GoogleDirections
#End Region

#Region "Variables"

    ''' <summary>
    ''' Indices start at 0 with at least nine slots. The directions handler sizes these arrays and
    ''' TripInstructions to one slot per leg, then writes leg i into them.
    ''' </summary>
    Dim wpLat((8)) As Double
    ''' <summary>
    ''' Paired with wpLat by index: slot i holds the start point of route leg i, and a slot whose
    ''' latitude and longitude are both zero gets no marker in GetMap.
    ''' </summary>
    Dim wpLng((8)) As Double
    ''' <summary>
    ''' Every order added since the last StartNewDelivery, including ones whose geocode is unusable;
    ''' MakeTripTicket looks orders up here, and the trip total adds StopEstimatedTime once per
    ''' entry.
    ''' </summary>
    Public NewOrderInfo As New List(Of GoogleMapsOrderInfo)
    ''' <summary>
    ''' Only the orders with a usable geocode, in the same order as googleDirections.Waypoints;
    ''' StartNewMap replaces the whole list on each run.
    ''' </summary>
    Private WaypointOrderInfo As New List(Of GoogleMapsOrderInfo)
    ''' <summary>
    ''' Static map zoom level; ZoomIn and ZoomOut keep it within 0 to 21, but StartNewDelivery sets
    ''' it from a string with no range check.
    ''' </summary>
    Dim zoom As Integer

    ''' <summary>
    ''' Map centre in degrees, moved by the Move methods and read by GetMap and OpenBrowser.
    ''' </summary>
    Dim CenterLat As Double
    Dim CenterLng As Double

    ''' <summary>
    ''' Copied to googleDirections.OptimizeWaypoints by StartNewMap.
    ''' </summary>
    Public OptimizeRoute As Boolean
    ''' <summary>
    ''' Minutes added to the trip total for each entry in NewOrderInfo; with 4 orders and 5 here,
    ''' the total grows by 20.
    ''' </summary>
    Public StopEstimatedTime As Double
    Public TravelMode As String                 'driving, walking, bicycling
    Public Language As String

    ''' <summary>
    ''' Indices start at 0, one entry per route leg. Each entry starts with "^orderId^" so it
    ''' can be found later by order id. For example, "^42^..." belongs to order 42.
    ''' </summary>
    Public TripInstructions(8) As String
    ''' <summary>
    ''' XAML for the directions panel, replaced by every directions result, whether it succeeded or
    ''' not.
    ''' </summary>
    Public DirectionsMarkup As String
    ''' <summary>
    ''' Order ids in visiting order, each followed by a comma, e.g. "42,17,"; the empty piece after
    ''' the last comma fails IsNumeric and is skipped by its readers.
    ''' </summary>
    Public OrderIdFromWayPointOrder As String
    ''' <summary>
    ''' After a directions result, holds the instruction text of the last leg, the return to the
    ''' start, still prefixed with "^wxyz^".
    ''' </summary>
    Public DirectionsBackHome As String

    Public CopyrightNotice As String
    ''' <summary>
    ''' Encoded overview polyline of the last route, drawn by GetMap through BuildPolylineString.
    ''' </summary>
    Private EncodedPolyLine As String

    Private _deliveryTripTicketPrintDirections As Boolean
    Private _deviceId As String
    Private _driverName As String
    Private _userId As Integer
    Private _code As Integer

    ''' <summary>
    ''' Holds the static map URL that GetMap builds.
    ''' </summary>
    Public Property MapImage As String
        Get
            Return _MapImage
        End Get
        Set
            If String.Equals(_MapImage, Value) Then Return
            _MapImage = Value
            OnPropertyChanged()
        End Set
    End Property
    Dim _MapImage As String
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()

        Try
            ' Assigning the WithEvents field here attaches the DirectionsComplete handler to this
            ' instance.
            googleDirections = New GoogleDirections

            ' Every view button shares this one command and passes its id as the command
            ' parameter.
            MainButtonCommand = New CommunityToolkit.Mvvm.Input.RelayCommand(Of String)(AddressOf MainButtonClicked)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

#End Region

#Region "Commands"

#End Region

#Region "Methods"



    ''' <summary>
    ''' Dispatches a button press by its id, compared case-insensitively. An unknown id does
    ''' nothing, and a Nothing id throws inside the Try and is only logged.
    ''' </summary>
    Private Sub MainButtonClicked(ByVal id As String)
        Try

            Select Case id.ToLower
                Case "zoomin"
                    ZoomIn()
                Case "zoomout"
                    ZoomOut()
                Case "moveup"
                    MoveUp()
                Case "movedown"
                    MoveDown()
                Case "moveleft"
                    MoveLeft()
                Case "moveright"
                    MoveRight()
                Case "openbrowser"
                    OpenBrowser()
                Case "setmaptype"
                    SetMapType()
                Case "settravelmode"
                    SetTravelMode()
                Case "printmap"
                ' "printmap" and "closestreetview" are accepted but perform no action.
                Case "closestreetview"
                Case "finished"
                    ' Hides the map control on the deliveries view model; no state in this class
                    ' is reset.
                    ServiceReferences.DeliveriesRef().MapControlVisible = False
                Case "help"
                    Dim strHelpUrl As String = "http://help.example/#t=Google_Maps.htm"
                    Process.Start(strHelpUrl)
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing until a directions result has set the notice.
    ''' </summary>
    Public Function GetCopyrightNotice() As String

        Try
            GetCopyrightNotice = CopyrightNotice
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            GetCopyrightNotice = ""
        End Try

    End Function

    Public Function GetDirectionsBackHome() As String
        Try
            GetDirectionsBackHome = DirectionsBackHome
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            GetDirectionsBackHome = ""
        End Try
    End Function

    ''' <summary>
    ''' Read by MakeTripTicket and GetOrderIds, which split it on commas.
    ''' </summary>
    Public Function GetOrderIdFromWaypointOrder() As String
        Try
            GetOrderIdFromWaypointOrder = OrderIdFromWayPointOrder
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            GetOrderIdFromWaypointOrder = ""
        End Try
    End Function

    ''' <summary>
    ''' String-typed overload that stores the fields as given, with no validation, and appends the
    ''' order to NewOrderInfo; only StartNewDelivery clears the list, so an order added twice
    ''' appears twice.
    ''' </summary>
    Public Sub AddOrder(ByVal OrderId As String,
                        ByVal CustomerName As String,
                        ByVal AddressStreet As String,
                        ByVal AddressNotes As String,
                        ByVal City As String,
                        ByVal PostalCode As String,
                        ByVal Phone As String,
                        ByVal OrderDateTime As String,
                        ByVal OrderTotal As String,
                        ByVal Geocode As String)

        Try
            Dim q As New GoogleMapsOrderInfo
            q.OrderId = OrderId
            q.CustomerName = CustomerName
            q.AddressStreet = AddressStreet
            q.AddressNotes = AddressNotes
            q.City = City
            q.PostalCode = PostalCode
            q.Phone = Phone
            q.OrderDateTime = OrderDateTime
            q.OrderTotal = OrderTotal
            q.Geocode = Geocode
            NewOrderInfo.Add(q)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first leg whose "^id^" marker equals strOrderId and returns its text with that
    ''' marker removed; for "42", "^42^text" gives "text". Entries without a marker pair yield ""
    ''' from ExtractOrderId, so an empty strOrderId matches the first of them.
    ''' </summary>
    Public Function GetTripInstruction(ByVal strOrderId As String) As String
        Try

            For i As Integer = 0 To UBound(TripInstructions)
                If ExtractOrderId(TripInstructions(i)) = strOrderId Then
                    GetTripInstruction = TripInstructions(i).Replace("^" & strOrderId & "^", "")
                    Exit Function
                End If

            Next


            ' Reached when no entry matches, including when the array has not yet been filled by a
            ' directions result.
            GetTripInstruction = TT_ERROR

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            GetTripInstruction = TT_ERROR
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed text between the first two carets, or "" when there are fewer than two.
    ''' InStr and Mid are 1-based, so for "^42^x" p1 is 1, p2 is 4, and Mid takes 2 characters from
    ''' position 2, giving "42".
    ''' </summary>
    Public Function ExtractOrderId(ByVal strTripInstructions As String) As String
        Try
            Dim p1 As Integer = InStr(strTripInstructions, "^")
            If p1 > 0 Then
                ' The search starts just past the first caret so that caret is not found again;
                ' "^^x" gives p2 = 2 and an empty id.
                Dim p2 As Integer = InStr(p1 + 1, strTripInstructions, "^")
                If p2 > 0 Then
                    ExtractOrderId = Trim(Mid(strTripInstructions, p1 + 1, p2 - p1 - 1))
                Else
                    ExtractOrderId = ""
                End If
            Else
                ExtractOrderId = ""
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ExtractOrderId = ""
        End Try

    End Function

    ''' <summary>
    ''' At zoom 20 a press moves to 21 and redraws; the next press finds 21, leaves zoom alone and
    ''' disables the button. Zooming in re-enables ZoomOut since there is room to go back.
    ''' </summary>
    Private Sub ZoomIn()
        Try
            If zoom < 21 Then
                zoom += 1
                GetMap()
                If ZoomOutEnabled = False Then
                    ZoomOutEnabled = True
                End If
            Else
                ZoomInEnabled = False

            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of ZoomIn at the lower limit 0: the press that finds zoom already at 0 disables the
    ''' button instead of changing the zoom.
    ''' </summary>
    Private Sub ZoomOut()
        Try
            If zoom > 0 Then
                zoom -= 1
                GetMap()
                If ZoomInEnabled = False Then
                    ZoomInEnabled = True
                End If
            Else
                ZoomOutEnabled = False

            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Joins the non-empty parts with single spaces, skipping Nothing or empty ones; "1 Main", ""
    ''' and "12345" give "1 Main 12345", and Trim drops the leading space left when the street is
    ''' missing.
    ''' </summary>
    Private Function FormatAddress(ByVal AddressStreet As String,
                                    ByVal City As String,
                                    ByVal PostalCode As String) As String

        Try

            Dim sInfo As String = ""

            If Not IsNothing(AddressStreet) Then
                If Len(AddressStreet) > 0 Then
                    sInfo &= AddressStreet
                End If
            End If

            If Not IsNothing(City) Then
                If Len(City) > 0 Then
                    sInfo &= " " & City
                End If
            End If

            If Not IsNothing(PostalCode) Then
                If Len(PostalCode) > 0 Then
                    sInfo &= " " & PostalCode
                End If
            End If

            FormatAddress = sInfo.Trim()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            FormatAddress = ""

        End Try
    End Function
    ''' <summary>
    ''' Writes sHtml followed by a line break to FileName; FileMode.Create replaces the contents of
    ''' any existing file.
    ''' </summary>
    Private Sub SaveHtml(ByVal sHtml As String,
                          ByVal FileName As String)

        Try
            Dim fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            Dim sw As New StreamWriter(fs)
            sw.WriteLine(sHtml)
            sw.Close()

            fs.Close()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the route as an encoded path to the static map URL; %7C is the URL-escaped "|" that
    ''' separates path options. While EncodedPolyLine is Nothing, the path ends at "enc:" with no
    ''' points.
    ''' </summary>
    Private Function BuildPolylineString() As String

        Try
            'http://developers.google.com/maps/documentation/staticmaps/#Paths
            BuildPolylineString = "&path=weight:5%7Ccolor:0xff0000ff%7Cenc:" & EncodedPolyLine

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            BuildPolylineString = ""
        End Try

    End Function

    Private Function BuildPathString(ByVal ResetLatLng As Boolean) As String

        BuildPathString = ""

    End Function

    ''' <summary>
    ''' Pans north by a step that shrinks as zoom grows, scaled from 0.003 degrees at zoom 15. Zoom
    ''' 17 gives (15-2)*0.003/15 = 0.0026, zoom 12 gives (15+3)*0.003/15 = 0.0036, and zoom 0 gives
    ''' 0.006. MoveDown, MoveLeft and MoveRight use the same step.
    ''' </summary>
    Private Sub MoveUp()
        If CenterLat < 88 Then
            If zoom = 15 Then
                CenterLat += 0.003
            Else

                Dim zoomDifference As Double
                Dim amount As Double
                If zoom > 15 Then
                    zoomDifference = zoom - 15
                    amount = (15 - zoomDifference) * 0.003 / 15
                    CenterLat += amount
                Else
                    zoomDifference = 15 - zoom
                    amount = (15 + zoomDifference) * 0.003 / 15
                    CenterLat += amount
                End If
            End If
            GetMap(True)
            Exit Sub
        End If
        ' Once the centre is at 88 degrees or more, it is pinned to 90 and no redraw happens.
        CenterLat = 90

    End Sub

    ''' <summary>
    ''' Like MoveUp but southward; at -88 or below, the centre is pinned to -90 without a redraw.
    ''' </summary>
    Private Sub MoveDown()
        If CenterLat > -88 Then
            If zoom = 15 Then
                CenterLat -= 0.003
            Else

                Dim zoomDifference As Double
                Dim amount As Double
                If zoom > 15 Then
                    zoomDifference = zoom - 15
                    amount = (15 - zoomDifference) * 0.003 / 15
                    CenterLat -= amount
                Else
                    zoomDifference = 15 - zoom
                    amount = (15 + zoomDifference) * 0.003 / 15
                    CenterLat -= amount
                End If
            End If

            GetMap(True)
            Exit Sub
        End If
        CenterLat = -90

    End Sub

    ''' <summary>
    ''' Pans west with the MoveUp step; at -178 or less, the centre jumps to 180, the opposite edge,
    ''' without a redraw.
    ''' </summary>
    Private Sub MoveLeft()
        If CenterLng > -178 Then
            If zoom = 15 Then
                CenterLng -= 0.003
            Else

                Dim zoomDifference As Double
                Dim amount As Double
                If zoom > 15 Then
                    zoomDifference = zoom - 15
                    amount = (15 - zoomDifference) * 0.003 / 15
                    CenterLng -= amount
                Else
                    zoomDifference = 15 - zoom
                    amount = (15 + zoomDifference) * 0.003 / 15
                    CenterLng -= amount
                End If
            End If
            GetMap(True)
            Exit Sub
        End If
        CenterLng = 180

    End Sub

    ''' <summary>
    ''' Pans east with the MoveUp step; at 178 or more, the centre jumps to -180 without a redraw.
    ''' </summary>
    Private Sub MoveRight()
        If CenterLng < 178 Then
            If zoom = 15 Then
                CenterLng += 0.003
            Else

                Dim zoomDifference As Double
                Dim amount As Double
                If zoom > 15 Then
                    zoomDifference = zoom - 15
                    amount = (15 - zoomDifference) * 0.003 / 15
                    CenterLng += amount
                Else
                    zoomDifference = 15 - zoom
                    amount = (15 + zoomDifference) * 0.003 / 15
                    CenterLng += amount
                End If
            End If
            GetMap(True)
            Exit Sub
        End If
        CenterLng = -180

    End Sub

    ''' <summary>
    ''' Opens the map service at the current centre by launching the Internet Explorer executable
    ''' with the URL as its argument.
    ''' </summary>
    Private Sub OpenBrowser()
        Try

            Dim sUrl As String = "http://maps.google.com/maps?q=" & CenterLat & "," & CenterLng
            System.Diagnostics.Process.Start("IExplore.exe", sUrl)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SetMapType()
        Try
            ' Toggles between roadmap and terrain; any other value, including Nothing before the
            ' first directions result, becomes roadmap.
            If MapType = "roadmap" Then
                MapType = "terrain"
                MapTypeText = "TERRAIN"
            Else
                MapType = "roadmap"
                MapTypeText = "ROADMAP"
            End If

            GetMap()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Maps TravelMode to the button caption; anything other than walking or bicycling, including
    ''' Nothing, shows DRIVING.
    ''' </summary>
    Private Sub SetTravelModeButton()

        Try

            Select Case TravelMode
                Case "walking"
                    TravelModeText = "WALKING"
                Case "bicycling"
                    TravelModeText = "BICYCLING"
                Case Else
                    TravelModeText = "DRIVING"
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Cycles walking to bicycling to driving and back to walking; driving or any unknown mode goes
    ''' to walking. The route is then requested again with the new mode.
    ''' </summary>
    Private Sub SetTravelMode()
        Try

            Select Case TravelMode
                Case "walking"
                    TravelMode = "bicycling"
                    SetTravelModeButton()
                Case "bicycling"
                    TravelMode = "driving"
                    SetTravelModeButton()
                Case Else
                    TravelMode = "walking"
                    SetTravelModeButton()
            End Select

            ' Not awaited, so this returns as soon as the request starts; the new route arrives
            ' through googleDir_DirectionsComplete, and exceptions inside StartNewMap are logged
            ' there.
            StartNewMap()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Google Maps Make Route"

#Region "Add Order"
    ''' <summary>
    ''' Typed overload; like the string overload, it appends to NewOrderInfo without checks.
    ''' </summary>
    Public Sub AddOrder(orderId As Integer, customerName As String, addressStreet As String, addressNotes As String, city As String, postalCode As String, phone As String, orderDateTime As Date, orderTotal As Double, geocode As String)

        Try
            Dim q As New GoogleMapsOrderInfo
            q.OrderId = orderId
            q.CustomerName = customerName
            q.AddressStreet = addressStreet
            q.AddressNotes = addressNotes
            q.City = city
            q.PostalCode = postalCode
            q.Phone = phone
            q.OrderDateTime = orderDateTime
            q.OrderTotal = orderTotal
            q.Geocode = geocode
            NewOrderInfo.Add(q)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
#End Region

#Region "Waypoint Order"

    ''' <summary>
    ''' Turns a directions result into the directions panel, map markers, per-leg trip instructions
    ''' and the visiting order, then draws the map and posts the trip. Origin and destination are
    ''' both the start address, so a route through n waypoints has n + 1 legs: legs 0 to n - 1 end
    ''' at deliveries, and the last leg returns home.
    ''' </summary>
    Public Sub googleDir_DirectionsComplete(ByVal result As GoogleDirectionsResult) Handles googleDirections.DirectionsComplete

        Dim sError As String = ""
        Dim sInfo As String = ""
        Dim sTripSummary As String
        Dim minutesThisLeg As Double
        Dim minutesTripTotal As Double = 0
        Dim LineItemMarkup As String = ""

        Try

            Dim status As String = result.status.ToUpper
            OrderIdFromWayPointOrder = ""

            ' Any status other than OK, compared case-insensitively, shows a red error banner,
            ' clears the progress flag and exits. Apart from OrderIdFromWayPointOrder, which was
            ' cleared just above, the previous route's markers and instructions stay as they were.
            Select Case status
                Case "OK"
                Case Else

                    LineItemMarkup &= "<Border Margin='5'>"
                    LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwBold, 50, "Red", mMarkup.CleanXaml("GOOGLE MAPS ERROR: " & result.status.Replace("_", " "))) & vbCrLf
                    LineItemMarkup &= "</Border>"

                    DirectionsMarkup = LineItemMarkup
                    ProgressVisible = False

                    Dim sMsg As String = "Google Maps Error: " & result.status.Replace("_", " ")
                    ' For REQUEST_DENIED, the help page on API keys is also opened with
                    ' Process.Start.
                    If status = "REQUEST_DENIED" Then

                        sMsg &= vbCrLf & vbCrLf & "Invalid API key. Obtain a Google Maps API key and try again. Refer to the help file for additional information."
                        Dim strHelpUrl As String = "http://help.example/#t=Google_Places_API_Key.htm"
                        Process.Start(strHelpUrl)

                    End If

                    Exit Sub

            End Select

            ProgressVisible = True
            MapType = "roadmap"
            MapTypeText = "ROADMAP"

            ' At least nine slots keep GetMap's fixed 0 to 8 loop in range, and a route with more
            ' legs gets one slot per leg. ReDim without Preserve resets old markers to zero, so
            ' slots beyond this route's legs draw nothing. routes(0) throws when the result has no
            ' routes; the exception is caught below and logged, and the progress flag is cleared.
            Dim legSlots As Integer = Math.Max(9, result.routes(0).legs.Count)
            ReDim wpLat(legSlots - 1)
            ReDim wpLng(legSlots - 1)
            ReDim TripInstructions(legSlots - 1)
            ' Each entry starts empty so that markers and step text can be appended with &=.
            For i As Integer = 0 To UBound(TripInstructions)
                TripInstructions(i) = ""

            Next

            sInfo &= "<Html><Font Face='Tahoma' Size='1'>"

            With result.routes(0)

                If .legs.Count > 0 Then
                    LineItemMarkup &= "<Border Margin='5'>"
                    LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwNormal, 12, "DarkSlateBlue", mMarkup.CleanXaml(.copyrights)) & vbCrLf
                    LineItemMarkup &= "</Border>"
                    If .warnings.Count > 0 Then

                        LineItemMarkup &= "<Border Background='Red' CornerRadius='7' Margin='5' Padding='5'  VerticalAlignment='Center'>"
                        LineItemMarkup &= "<Grid><Grid.ColumnDefinitions><ColumnDefinition Width='.2*'/><ColumnDefinition Width='.8*'/></Grid.ColumnDefinitions>"
                        LineItemMarkup &= "<Path VerticalAlignment='Center' HorizontalAlignment='Center' Grid.Column='0' Fill='White' Data='M29.225,23.567l-3.778-6.542c-1.139-1.972-3.002-5.2-4.141-7.172l-3.778-6.542c-1.14-1.973-3.003-1.973-4.142,0L9.609,9.853c-1.139,1.972-3.003,5.201-4.142,7.172L1.69,23.567c-1.139,1.974-0.207,3.587,2.071,3.587h23.391C29.432,27.154,30.363,25.541,29.225,23.567zM16.536,24.58h-2.241v-2.151h2.241V24.58zM16.428,20.844h-2.023l-0.201-9.204h2.407L16.428,20.844z'/>"
                        LineItemMarkup &= "<StackPanel Grid.Column='1' VerticalAlignment='Center' HorizontalAlignment='Center'>"


                        For i As Integer = 0 To .warnings.Count - 1
                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwBold, 12, "White", mMarkup.CleanXaml(.warnings(i))) & vbCrLf
                        Next

                        LineItemMarkup &= "</StackPanel>"
                        LineItemMarkup &= "</Grid>"
                        LineItemMarkup &= "</Border>"

                    End If
                    sInfo &= "Stops this trip: " & result.routes(0).legs.Count.ToString & "<BR/><BR/>"

                    ' One leg is the return home, so 4 legs read "3 DELIVERIES THIS TRIP".
                    sTripSummary = (result.routes(0).legs.Count - 1).ToString & " DELIVERIES THIS TRIP"

                    LineItemMarkup &= "<Border Background='Blue' CornerRadius='7' Margin='5' Padding='5'  VerticalAlignment='Center'>"
                    LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwBold, 12, "White", sTripSummary) & vbCrLf
                    LineItemMarkup &= "</Border>"


                    For i As Integer = 0 To result.routes(0).legs.Count - 1
                        minutesThisLeg = 0
                        LineItemMarkup &= "<Border BorderThickness='1' CornerRadius='7' BorderBrush='Blue' Padding='5' Margin='5'><StackPanel>"

                        ' Marker i + 1 goes at the start of leg i, so marker 1 is the start
                        ' address and each later marker is the previous delivery.
                        wpLat(i) = result.routes(0).legs(i).start_location.lat
                        wpLng(i) = result.routes(0).legs(i).start_location.lng

                        ' The last leg is the return trip; instead of an order id, it gets the
                        ' "^wxyz^" marker, which MakeTripTicket strips from the return directions.
                        If i = result.routes(0).legs.Count - 1 Then


                            TripInstructions(i) &= "^wxyz^"

                            sInfo &= "<Font Color = 'Blue'><B>Back to My Restaurant</B></Font><BR/>"
                            sTripSummary = "My Restaurant"

                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 5, 0, 0, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 12, "DarkGreen", sTripSummary) & vbCrLf
                            sTripSummary = DeliveryMapSettings.GoogleMapsStartAddressCoordinates
                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 12, "DarkGreen", sTripSummary) & vbCrLf

                        Else

                            ' Preconditions: waypoint_order(i) indexes both WaypointOrderInfo and
                            ' googleDirections.Waypoints, so the two lists must hold the same
                            ' orders in the same order. StartNewMap fills both together from the
                            ' orders that have a usable geocode, so the indices line up.
                            OrderIdFromWayPointOrder &= WaypointOrderInfo(.waypoint_order(i)).OrderId.ToString & ","

                            ' The "^id^" marker lets GetTripInstruction find this leg's text by
                            ' order id; waypoint_order(i) gives the index, in the request's
                            ' waypoint list, of the stop visited i-th.
                            TripInstructions(i) &= "^" & WaypointOrderInfo(.waypoint_order(i)).OrderId.ToString & "^"

                            sInfo &= "<Font Color = 'Blue'><B>STOP #" & (i + 1).ToString & ":</B></Font> <Font Color = 'Red'><B>" & googleDirections.Waypoints(.waypoint_order(i)).ToString & " " & WaypointOrderInfo(.waypoint_order(i)).CustomerName.ToString & "</B></Font><BR/>"


                            sTripSummary = " DELIVERY #" & (i + 1).ToString & " (ORDER #" & WaypointOrderInfo(.waypoint_order(i)).OrderId.ToString & "  " & FormatCurrency(WaypointOrderInfo(.waypoint_order(i)).OrderTotal) & ")"
                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 5, 0, 3, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 12, "Blue", sTripSummary) & vbCrLf

                            sTripSummary = WaypointOrderInfo(.waypoint_order(i)).CustomerName.ToString & " " & WaypointOrderInfo(.waypoint_order(i)).Phone.ToString
                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 5, 0, 0, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 11, "Red", sTripSummary) & vbCrLf
                            sTripSummary = googleDirections.Waypoints(.waypoint_order(i)).ToString
                            LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 2, 0, 3, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 11, "Red", sTripSummary) & vbCrLf

                        End If

                        ' Each step adds a numbered line to the panel and, through
                        ' ReceiptFormat.FormatTripLeg, to this leg's trip instruction.
                        For x As Integer = 0 To .legs(i).steps.Count - 1

                            sInfo &= "&nbsp;&nbsp;<U>" & (x + 1).ToString & "</U> " & .legs(i).steps(x).html_instructions.ToString & " " & .legs(i).steps(x).distance.text & " " & .legs(i).steps(x).duration.text & "<BR/>"
                            sTripSummary = .legs(i).steps(x).html_instructions.ToString & " (" & .legs(i).steps(x).distance.text & "/" & .legs(i).steps(x).duration.text & ")"

                            sTripSummary = mMarkup.CleanXaml(sTripSummary)
                            LineItemMarkup &= mMarkup.MarkupTextInstruction(mMarkup.MarkupTextAlign.muTxtLeft, mMarkup.MarkupVerticalAlign.muVaCenter, 12, 0, 0, 2, 0, 1, 1,
                                                         mMarkup.MarkupFontWeight.muFwNormal, 10, "Black", sTripSummary, (x + 1).ToString) & vbCrLf

                            ' Duration texts such as "12 mins" or "1 min" reduce to a number that
                            ' is added to the leg's minutes. A text such as "1 hour 5 mins" leaves
                            ' "1 hour 5", which fails IsNumeric and adds nothing.
                            Dim strt As String = Replace(.legs(i).steps(x).duration.text, "mins", "").Trim
                            strt = Replace(strt, "min", "").Trim
                            If IsNumeric(strt) Then
                                minutesThisLeg += strt
                            End If

                            TripInstructions(i) &= ReceiptFormat.FormatTripLeg((x + 1).ToString, mMarkup.CleanXaml(.legs(i).steps(x).html_instructions.ToString), .legs(i).steps(x).duration.text, .legs(i).steps(x).distance.text)

                        Next

                        ' Overwritten on every leg, so after the loop it holds the last leg, the
                        ' return home.
                        DirectionsBackHome = TripInstructions(i)

                        Dim strStreetView As String = "http://maps.googleapis.com/maps/api/streetview?size=640x640&location=" & result.routes(0).legs(i).end_location.lat & "," & result.routes(0).legs(i).end_location.lng & "&sensor=false"

                        ' The leg's parsed minutes go into its yellow box and into the running
                        ' trip total.
                        minutesTripTotal += minutesThisLeg
                        sTripSummary = minutesThisLeg.ToString & " min"

                        LineItemMarkup &= "<Border Background='Yellow' CornerRadius='7' Margin='5' Padding='5'  VerticalAlignment='Center'>"
                        LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 1, 1, mMarkup.MarkupFontWeight.muFwBold, 12, "Black", sTripSummary) & vbCrLf
                        LineItemMarkup &= "</Border>"

                        sInfo &= "<BR/><BR/>"

                        LineItemMarkup &= (mMarkup.AddMarkupButtons(result.routes(0).legs(i).end_location.lat, result.routes(0).legs(i).end_location.lng))

                        LineItemMarkup &= "</StackPanel></Border>"

                    Next i

                    ' Stop time is counted per entry in NewOrderInfo, including orders whose
                    ' geocode kept them off the route; 3 orders at 5 minutes add 15.
                    minutesTripTotal += NewOrderInfo.Count * StopEstimatedTime

                    LineItemMarkup &= "<Border Background='Yellow' CornerRadius='7' Margin='5' Padding='5'  VerticalAlignment='Center'><StackPanel>"
                    sTripSummary = "Total Trip Time: " & minutesTripTotal.ToString & " min"

                    LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwBold, 12, "Black", sTripSummary) & vbCrLf
                    LineItemMarkup &= mMarkup.MarkupText(mMarkup.MarkupTextAlign.muTxtCenter, mMarkup.MarkupVerticalAlign.muVaCenter, 0, 0, 0, 0, 0, 0, 0, mMarkup.MarkupFontWeight.muFwBold, 12, "Black", sTripSummary) & vbCrLf

                    LineItemMarkup &= "</StackPanel></Border>"

                Else

                End If

                CopyrightNotice = Replace(.copyrights, "©", "copyright ")
                ' Stored before GetMap runs below, so the drawn map includes this route's line.
                EncodedPolyLine = .overview_polyline.encodedPoints.ToString
                sInfo &= .copyrights


            End With

            sInfo &= "</Font></Html>"


            sInfo.Replace("Â", "")


            ' The header and footer wrap the leg boxes, and the header is given the leg count.
            LineItemMarkup = mMarkup.DirectionsHeader(result.routes(0).legs.Count) & LineItemMarkup & mMarkup.DirectionsFooter()

            DirectionsMarkup = LineItemMarkup

            ' Draws and downloads the map now that markers and polyline are updated; a failed
            ' download gives Nothing, which is still passed on.
            Dim imgMap As System.Drawing.Bitmap = GetMap()

            ProgressVisible = False

            ' MakeTripTicket and GetOrderIds run here, after the loop has filled
            ' OrderIdFromWayPointOrder and TripInstructions, which both of them read.
            ServiceReferences.DeliveriesRef.PostTrip(result, DirectionsMarkup, imgMap, MakeTripTicket(), GetOrderIds, _code, _driverName, _userId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ProgressVisible = False
        End Try
    End Sub

    Public Function MakeTripTicket() As String
        Try

            Dim employeeNumber As String = ""
            Dim Emp As String = ""
            Dim TripTicket As String = ""
            Dim li As Integer = 0
            Dim sTripTktInstr As String = ""
            Dim sReturnInstructions As String = ""

            TripTicket = "Trip Ticket"

            ' Splitting "42,17," gives "42", "17" and "", so iIdCount is 2 and the last piece is
            ' skipped by IsNumeric.
            Dim ids As String() = Split(GetOrderIdFromWaypointOrder, ",")

            Dim iIdCount As Integer = UBound(ids)

            For li = 0 To iIdCount

                'Only one delivery per stop

                For Each orderInfo As GoogleMapsOrderInfo In NewOrderInfo
                    If IsNumeric(ids(li)) AndAlso orderInfo.OrderId = ids(li) Then

                        ' sTripTktInstr keeps its value across orders but is only ever set here,
                        ' so with the flag off it stays empty and no stop text is appended.
                        If _deliveryTripTicketPrintDirections Then
                            sTripTktInstr = Replace(GetTripInst(ids(li)), "*1", Chr(10) & "*1")
                        End If
                        ' "^^^^" sequences in the instruction text become line feeds for the
                        ' printer.
                        sTripTktInstr = Replace(sTripTktInstr, "^^^^", Chr(10))
                        TripTicket &= sTripTktInstr

                        Exit For
                    End If
                Next

            Next

            If _deliveryTripTicketPrintDirections Then

                sReturnInstructions = GetDirectionsBackHome()
                ' Replacing "^wxyz^*1" removes the return leg's marker and starts the text on a
                ' new line.
                sReturnInstructions = Replace(sReturnInstructions, "^wxyz^*1", Chr(10) & "*1")
                sReturnInstructions = Replace(sReturnInstructions, "^^^^", Chr(10))

                sReturnInstructions = PosExtensions.MiniReportFormat.CenterLineRpt("---------------------------", 40) & Chr(10) &
                PosExtensions.MiniReportFormat.CenterLineRpt("RETURN DIRECTIONS", 40) & Chr(10) &
                sReturnInstructions & Chr(10) &
                PosExtensions.MiniReportFormat.CenterLineRpt("---------------------------", 40) & Chr(10)

                TripTicket &= Chr(10) & sReturnInstructions
                TripTicket &= Chr(10) & PosExtensions.MiniReportFormat.CenterLineRpt(GetCopyrightNotice, 40) & Chr(10)

            Else
                ' Without directions, only a closing line feed is added.
                TripTicket &= Chr(10)
            End If

            MakeTripTicket = TripTicket

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            MakeTripTicket = "MakeTripTicketError"
        End Try
    End Function

    ''' <summary>
    ''' Numeric entries of the visiting order as integers, in visiting order. An id such as
    ''' "99999999999" passes IsNumeric but overflows Integer, so the whole result is Nothing and the
    ''' error is logged.
    ''' </summary>
    Private Function GetOrderIds() As List(Of Integer)
        Try
            Dim orderIds As New List(Of Integer)
            Dim ids As String() = Split(GetOrderIdFromWaypointOrder, ",")
            For li As Integer = 0 To UBound(ids)
                If IsNumeric(ids(li)) Then
                    orderIds.Add(ids(li))
                End If
            Next
            Return orderIds
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Integer wrapper over GetTripInstruction. The id is turned into its plain decimal string, so
    ''' a marker written as "^042^" would not match 42.
    ''' </summary>
    Public Function GetTripInst(ByVal orderId As Integer) As String
        Try

            GetTripInst = GetTripInstruction(orderId)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            GetTripInst = ""
        End Try
    End Function

#End Region

#End Region

#Region "Start New"

    ''' <summary>
    ''' Runs a whole route: it reads the print-directions setting, then resets the delivery with
    ''' travel mode and language from settings, zoom 12 and no per-stop time. It then adds each
    ''' address as an order and requests directions. Missing order dates and totals become their
    ''' types' default values.
    ''' </summary>
    Public Async Function GoogleMapsMakeRoute(ByVal driverId As Integer, ByVal driverName As String, ByVal code As Integer, ByVal googleMapsList As List(Of GoogleMapsAddressInfo)) As Task
        Try
            Dim printDirections As Boolean = Await GetBooleanSetting("DeliveryTripTicketPrintDirections")
            Dim deviceId As String = ""

            ' Passes an empty device id; a stop estimate of "0" means the trip total is travel
            ' time alone.
            StartNewDelivery(True, Dataservice.DeliveryMapSettings.GoogleMapsTravelMode, "12", "0", Dataservice.DeliveryMapSettings.Language, printDirections, deviceId, driverName, driverId, code)

            For Each addressInfo As GoogleMapsAddressInfo In googleMapsList
                AddOrder(addressInfo.OrderId, addressInfo.CustomerName, addressInfo.AddressStreet, addressInfo.AddressNotes, addressInfo.City, addressInfo.PostalCode, addressInfo.Phone, addressInfo.OrderDateTime.GetValueOrDefault, addressInfo.OrderTotal.GetValueOrDefault, addressInfo.Geocode)
            Next

            ' Awaited, so this completes when GetDirections does; the map and trip are produced in
            ' the DirectionsComplete handler.
            Await StartNewMap()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Resets for a new route; call it before AddOrder, since it clears NewOrderInfo. Strings are
    ''' parsed with CInt and CDbl. A bad zoom such as "abc" throws after the list is cleared, and
    ''' the fields assigned after that line keep their old values.
    ''' </summary>
    Public Sub StartNewDelivery(ByVal optimize As Boolean,
                                ByVal strTravelMode As String,
                                ByVal strZoomLevel As String,
                                ByVal strStopEstimate As String,
                                ByVal languageAbb As String,
                                ByVal deliveryTripTicketPrintDirections As Boolean,
                                ByVal deviceId As String,
                                ByVal driverName As String,
                                ByVal userId As Integer,
                                ByVal code As Integer)
        Try
            OptimizeRoute = optimize
            TravelMode = strTravelMode
            Language = languageAbb
            SetTravelModeButton()
            NewOrderInfo.Clear()
            zoom = CInt(strZoomLevel)
            StopEstimatedTime = CDbl(strStopEstimate)
            _deliveryTripTicketPrintDirections = deliveryTripTicketPrintDirections
            _deviceId = deviceId
            _driverName = driverName
            _userId = userId
            _code = code
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request: start and end at the configured start coordinates for a round trip, one
    ''' waypoint per order with a usable geocode, then the optimize flag, travel mode and language.
    ''' </summary>
    Public Async Function StartNewMap() As Task
        Try
            Dim waypoints As New List(Of String)
            Dim waypointOrders As New List(Of GoogleMapsOrderInfo)

            googleDirections.Origin = DeliveryMapSettings.GoogleMapsStartAddressCoordinates
            googleDirections.Destination = googleDirections.Origin

            For Each orderInfo As GoogleMapsOrderInfo In NewOrderInfo
                ' A usable geocode is non-blank, contains a comma and does not contain "ERROR".
                ' Other orders stay in NewOrderInfo but are left off the route and out of
                ' WaypointOrderInfo.
                If Len(Trim(orderInfo.Geocode)) > 0 AndAlso Not orderInfo.Geocode.Contains("ERROR") AndAlso orderInfo.Geocode.Contains(",") Then
                    waypoints.Add(orderInfo.Geocode)
                    waypointOrders.Add(orderInfo)
                End If
            Next

            ' Both lists are assigned together, so waypoint_order indices in the result point to
            ' the same order in each.
            googleDirections.Waypoints = waypoints
            WaypointOrderInfo = waypointOrders
            googleDirections.OptimizeWaypoints = OptimizeRoute
            googleDirections.TravelMode = TravelMode
            googleDirections.Language = Language

            ' The key is sent with the request; the result is handled by
            ' googleDir_DirectionsComplete when that event is raised.
            Await googleDirections.GetDirections(DeliveryMapSettings.GoogleMapsGeocodingApiKey)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Map"
    ''' <summary>
    ''' Draws the map: a Google static map at the current centre, zoom and map type, with the
    ''' route's polyline and a numbered marker on each stop. MapImage takes the map's address and
    ''' the downloaded image is returned; Nothing when it can't be had (logged).
    ''' </summary>
    Private Function GetMap(Optional resetLatLng As Boolean = False) As System.Drawing.Bitmap
        Try
            ' Invariant culture keeps the decimal point as "." in the URL whatever the machine's
            ' locale.
            Dim inv = Globalization.CultureInfo.InvariantCulture
            ' The service base comes from an environment variable when it is set, otherwise from
            ' the public Maps API host.
            Dim url As String = If(Environment.GetEnvironmentVariable("WELSANEX_GOOGLE_URL"), "https://maps.googleapis.com") & "/maps/api/staticmap?size=640x640" &
                "&center=" & CenterLat.ToString(inv) & "," & CenterLng.ToString(inv) & "&zoom=" & zoom & "&maptype=" & MapType &
                BuildPolylineString() & BuildPathString(resetLatLng)
            ' Only slots 0 to 8 are read, so at most nine markers are drawn, labelled 1 to 9; legs
            ' beyond the ninth get no marker.
            For i As Integer = 0 To 8
                If wpLat(i) <> 0 OrElse wpLng(i) <> 0 Then
                    url &= "&markers=label:" & (i + 1) & "%7C" & wpLat(i).ToString(inv) & "," & wpLng(i).ToString(inv)
                End If
            Next
            url &= "&key=" & DeliveryMapSettings.GoogleMapsGeocodingApiKey
            ' Set before the download, so bound views get the URL even when the download fails.
            MapImage = url
            Using client As New Net.Http.HttpClient
                ' .Result blocks the calling thread until the download finishes. The Bitmap copy
                ' lets the returned image outlive the stream disposed here.
                Using ms As New MemoryStream(client.GetByteArrayAsync(url).Result)
                    Return New System.Drawing.Bitmap(System.Drawing.Image.FromStream(ms))
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region

End Class
