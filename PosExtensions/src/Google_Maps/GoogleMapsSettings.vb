' Builds a DeliveryMapSettings object from named settings read through MiscUtilities, each with a
' fallback default, then corrects one value before returning it. The object supplies the geocoding
' key that _googleGeocode.GetCoordinates sends. Any exception is logged and Nothing is returned,
' so callers must check for Nothing before using the result.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic


Namespace Google_Maps
Public Class GoogleMapsSettings
    Public Shared Async Function GetDeliveryMapSettings() As Task(Of DeliveryMapSettings)
        Try


            Dim _settings = New DeliveryMapSettings
            With _settings
                .DeliveryMapInterface = Await MiscUtilities.GetNumeric("DeliveryMapInterface", 0)
                .DeliveryMapDisplayDistance = Await MiscUtilities.GetBool("DeliveryMapDisplayDistance", False)
                .DeliveryTripTicketPrintDirections = Await MiscUtilities.GetBool("DeliveryTripTicketPrintDirections", False)
                .DeliveryMapStopEstimate = Await MiscUtilities.GetNumeric("DeliveryMapStopEstimate", 0)
                .GoogleMapsTravelMode = Await MiscUtilities.GetString("GoogleMapsTravelMode", "")
                .GoogleMapsUnits = Await MiscUtilities.GetString("GoogleMapsUnits", "")
                .DeliveryMapDistanceLimit = Await MiscUtilities.GetNumeric("DeliveryMapDistanceLimit", 0)
                .GoogleMapsZoomLevel = Await MiscUtilities.GetNumeric("GoogleMapsZoomLevel", 0)
                .GoogleMapsStartAddressCoordinates = Await MiscUtilities.GetString("GoogleMapsStartAddressCoordinates", "")
                ' Suffix and language are trimmed, so leading or trailing spaces in the stored
                ' text are not carried into the settings.
                .DeliveryMapLocationSuffix = Trim(Await MiscUtilities.GetString("DeliveryMapLocationSuffix", ""))
                .Language = Trim(Await MiscUtilities.GetString("GoogleMapsLanguage", ""))
                ' With a debugger attached, the key comes from RegistryHelpers.RegRead under
                ' "Development" instead of the settings store, so a debugging session uses its own
                ' key.
                .GoogleMapsGeocodingApiKey = If(Debugger.IsAttached,
                    RegistryHelpers.RegRead("Development", "GoogleMapsGeocodingApiKey"),
                    Await MiscUtilities.GetString("GoogleMapsGeocodingApiKey", ""))
            End With

            With _settings
                ' A limit of zero or below, including the 0 default used when the setting is
                ' missing, becomes 5.
                If .DeliveryMapDistanceLimit <= 0 Then .DeliveryMapDistanceLimit = 5
            End With
            Return _settings

        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing

        End Try
    End Function
End Class
End Namespace
