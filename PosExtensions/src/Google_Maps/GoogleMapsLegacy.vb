' Reads the delivery map settings stored under the Delivery registry section, one value per public
' method. Each method logs any exception and returns False, 0 or an empty string. Flags are true
' only for the stored text "1". Numeric settings pass through LegacyNumber, and text settings are
' returned exactly as stored.
Imports SettingsHelpers
Imports Microsoft.VisualBasic

''' <summary>
''' Reads the delivery map settings as earlier versions kept them, in the Delivery registry
''' section, so an upgrade can carry them into the location settings. A missing or unreadable
''' value gives the same default as GoogleMapsSettings.
''' </summary>
Public Class GoogleMapsLegacy

    Public Shared Function DeliveryMapDisplayDistance() As Boolean
        Try
            ' Only the exact text "1" is true, so values such as "True" or "01" read as False.
            Return RegistryHelpers.RegRead("Delivery", "DeliveryMapDisplayDistance") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapDisplayDistance")
            Return False
        End Try
    End Function

    Public Shared Function DeliveryTripTicketPrintDirections() As Boolean
        Try
            Return RegistryHelpers.RegRead("Delivery", "DeliveryTripTicketPrintDirections") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryTripTicketPrintDirections")
            Return False
        End Try
    End Function

    Public Shared Function DeliveryMapStopEstimate() As Double
        Try
            ' LegacyNumber does not catch exceptions, so a registry failure lands in this method's
            ' Catch and returns 0.
            Return LegacyNumber("DeliveryMapStopEstimate")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapStopEstimate")
            Return 0
        End Try
    End Function

    Public Shared Function DeliveryMapGoogleTravelMode() As String
        Try
            ' The text is returned unchecked, so any travel mode name is passed on as stored.
            Return RegistryHelpers.RegRead("Delivery", "GoogleMapsTravelMode")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapGoogleTravelMode")
            Return String.Empty
        End Try
    End Function

    Public Shared Function DeliveryMapGoogleUnits() As String
        Try
            Return RegistryHelpers.RegRead("Delivery", "GoogleMapsUnits")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapGoogleUnits")
            Return String.Empty
        End Try
    End Function

    Public Shared Function DeliveryMapDistanceLimit() As Double
        Try
            Return LegacyNumber("DeliveryMapDistanceLimit")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapDistanceLimit")
            Return 0
        End Try
    End Function

    Public Shared Function DeliveryMapGoogleZoomLevel() As Double
        Try
            ' The zoom level is kept as a Double, so a stored "12.5" is not rounded.
            Return LegacyNumber("GoogleMapsZoomLevel")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapGoogleZoomLevel")
            Return 0
        End Try
    End Function

    Public Shared Function DeliveryMapGoogleStartAddressCoordinates() As String
        Try
            Return RegistryHelpers.RegRead("Delivery", "GoogleMapsStartAddressCoordinates")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapGoogleStartAddressCoordinates")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A value that is not a number reads as 0.
    ''' </summary>
    Private Shared Function LegacyNumber(valueName As String) As Double
        Dim value As String = RegistryHelpers.RegRead("Delivery", valueName)
        ' IsNumeric and CDbl both follow the current culture. For example, "12.5" gives 12.5,
        ' while "abc" or an empty value gives 0.
        Return If(IsNumeric(value), CDbl(value), 0)
    End Function

End Class
