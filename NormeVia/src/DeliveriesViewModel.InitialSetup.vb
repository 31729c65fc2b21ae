Imports System.Net.Sockets
Imports LormeTia
Imports PosExtensions
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Input
Imports CloudClient
Imports HttpClientAPI
Imports PosExtensionsStandard
Imports NormeVia.ViewModels.Base
Imports System.Net.Http
Imports MobileEntities
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            ' Delivery App Web Service URL
            ' WELSANEX_DELIVERY_URL sends the requests to that address (the stand-in) instead.
            DeliveryServiceUrl = If(Environment.GetEnvironmentVariable("WELSANEX_DELIVERY_URL"), If(System.Diagnostics.Debugger.IsAttached, "https://localhost:7030/", "https://delivery.example/"))
            DeliveryAppEnabled = Await GetBooleanSetting("DeliveryAppEnabled")
            ' When the delivery app is disabled, no client is created here.
            If DeliveryAppEnabled Then
                ' Initialize Web Service Client
                deliveryServiceHttpClient = New HttpClient With {
                    .BaseAddress = New Uri(DeliveryServiceUrl),
                    .Timeout = TimeSpan.FromSeconds(10)
                }
            End If

            ' When true, transfers the customer order to the drivers order on delivery dispatch
            _deliveryTransferOrderToDriver = Await GetBooleanSetting("DeliveryTransferOrderToDriver")

            ' When true, only drivers who are clocked in can be selected
            _clockedInDriversOnly = Await GetBooleanSetting("ClockedInDriversOnly")

            ' Get business name for delivery list printing
            _businessName = Await GetStringSetting("BusinessName")

            ' Reprint customer receipts when checking out deliveries and paying with cash
            _reprintCustomerReceiptsOnDeliveryOut = Await GetBooleanSetting("ReprintCustomerReceiptsOnDeliveryOut")

            ' How many minutes until delivery is highlighted as overdue on the delivery dispatch screen
            _deliveryAlertMinutes = Await GetNumericSetting("DeliveryAlertMinutes")

            ' Sort drivers by driver last checkout time
            _orderDriversByLastTimeOut = Await GetBooleanSetting("OrderDriversByLastTimeOut")

            ' Print Trip Ticket
            DeliveryCheckoutPrintTripTicket = Await GetBooleanSetting("DeliveryCheckoutPrintTripTicket")

            ' Home Page Delivery Dispatch Buttons Visibility
            DeliveryCheckInSettleCashButton = Await GetBooleanSetting("DeliveryCheckInSettleCashButton")
            DeliveryCheckInSettleButton = Await GetBooleanSetting("DeliveryCheckInSettleButton")

            ' Set CheckInOut visible to true
            CheckOutVisible = False
            CheckInVisible = False
            CheckInOutVisible = True

            ' The flag must be set before the text update so the button text matches it.
            OpenClosedButtonIsClosed = False
            UpdateOpenClosedButtonText()
            Return True
        Catch ex As Exception
            ' If one setting fails, the settings after it and the button state below are not
            ' applied.
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function StartOver(Optional HideMapControl As Boolean = True) As Task

        Try
            SubmitButtonEnabled = False

            CheckInOutVisible = True
            CheckOutVisible = False
            CheckInVisible = False

            ' Passing False keeps the map visible through the reset.
            If HideMapControl Then
                MapControlVisible = False
            End If

            ' The selection is cleared before the drivers are rebound.
            SelectedDriverID = Nothing

            ' Refresh open deliveries
            Await GetOpenDeliveries()

            ' Bind drivers
            Await GetDrivers()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Public Async Function GetOpenDeliveries() As Task
        Try
            ' Bind list of open deliveries - Updates order summary text
            OpenDeliveries = Await Dataservice.UnsentDeliveriesList()
            For Each item In OpenDeliveries
                ' A Geocode of Nothing, an empty or blank value, one containing
                ' "ERROR", or one without a comma triggers a new lookup.
                If item.CustomerDetails.Geocode Is Nothing OrElse
                        (Len(Trim(item.CustomerDetails.Geocode)) = 0 Or
                        item.CustomerDetails.Geocode.Contains("ERROR") Or
                        Not item.CustomerDetails.Geocode.Contains(",")) Then
                    ' Lookups run one after another, each awaited, in list order.
                    Await GetDistanceDuration(item.CustomerDetails)
                End If
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetDistanceDuration(customerDetails As CustomerDetail) As Task
        ' Errors are logged and not rethrown, so the loop in GetOpenDeliveries moves on to the
        ' next delivery.
        Try
            Dim Fulladdress As String = ""
            ' When distance display is off, nothing is looked up or saved, and the customer's
            ' values stay as they were.
            If Dataservice.DeliveryMapSettings.DeliveryMapDisplayDistance = True Then
                ' Address sent to the google distance service
                Fulladdress = Fulladdress & customerDetails.StreetNumber.Trim & " "
                Fulladdress = Fulladdress & customerDetails.Street.Trim & " "
                Fulladdress = Fulladdress & customerDetails.City.Trim & " "
                Fulladdress = Fulladdress & customerDetails.PostalCode.Trim
                If Len(Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix) > 0 Then
                    Fulladdress = Fulladdress & " " & Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix
                End If

                Dim results As New GoogleDistanceResult
                results = GoogleDistance.GetDistance(Fulladdress, Dataservice.DeliveryMapSettings, TT_INVALIDADDRESS)

                customerDetails.Distance = results.Distance
                customerDetails.Duration = results.Duration
                customerDetails.Geocode = results.Geocode
                ' For example, a distance of "3.2 km" and a duration of "8 mins" give "3.2 km / 8
                ' mins". With an empty duration, only the distance is shown.
                customerDetails.DistanceDurationText = results.Distance.ToString
                If Len(customerDetails.Duration) > 0 Then
                    customerDetails.DistanceDurationText = customerDetails.DistanceDurationText & " / " & customerDetails.Duration.ToString
                End If

                'geocode lookup
                Dim dblCoordinates As String = ""
                dblCoordinates = _googleGeocode.GetCoordinates(Fulladdress, Dataservice.DeliveryMapSettings)

                ' This replaces the Geocode set from the distance result, so the stored value
                ' always comes from the coordinates lookup.
                customerDetails.Geocode = dblCoordinates.ToString

                ' Only the first open delivery with this customer is updated, because of Exit For.
                For Each item In OpenDeliveries
                    If item.Customer.CustomerId = customerDetails.CustomerId Then
                        item.CustomerDetails.Distance = results.Distance
                        item.CustomerDetails.Duration = results.Duration
                        item.CustomerDetails.Geocode = dblCoordinates
                        Exit For
                    End If
                Next

                ' Update distance, duration and geocode in the database
                Dim strSQL As String = "Update Customers Set Distance = '" & If(customerDetails.Distance, "").Replace("'", "''") & "', Duration = '" & If(customerDetails.Duration, "").Replace("'", "''") & "', Geocode='" & If(Left(customerDetails.Geocode, 35), "").Replace("'", "''") & "' Where CustomerId = " & customerDetails.CustomerId
                Await Dataservice.SqlExecute(strSQL)

                results = Nothing
                dblCoordinates = Nothing

            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
