' Applies one database version step: it adds a refunds end-of-day report row, creates the
' OrderStatusUpdates table, seeds a Mapping location settings category with its settings, and
' deletes two boolean settings. Each method catches every exception and writes it to the error
' log, so a failed step is recorded but does not stop the caller. The methods share no state. Each
' one opens its own context or runs raw SQL through the shared helpers. Only the mapping step has
' a required internal order: it adds the type field, saves the type, and then adds the settings
' that reference it.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.Permission_Helper
Imports PosExtensions.DatabaseFunctions.mAdo

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Inserts the refunds report with 20 used as its report id, button position and image id. The
    ''' row is flagged unsynced and set to print automatically at end of day.
    ''' </summary>
    Private Async Function AddRefundsEndOfDayReport() As Task
        Try
            ' Call-center installations return here, so they never get this report row.
            If StartupParameters.IsCallCenter() Then
                Exit Function
            End If
            Using db = New AppDBContext
                Dim eodReport As New EndOfDayReport() With {
                        .ReportId = 20,
                        .ReportName = "REFUNDS",
                        .ButtonPosition = 20,
                        .ButtonImageId = 20,
                        .AutoPrintEndOfDay = True,
                        .Disable = False,
                        .IsSynced = False
                    }
                db.EndOfDayReports.Add(eodReport)
                ' There is no existence check before the insert, so any database error from this
                ' save, such as a key conflict, goes to the catch and is only logged.
                Await db.SaveChangesAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates the table with raw SQL only when TableExists reports it missing, so running this
    ''' again does nothing.
    ''' </summary>
    Private Async Function AddOrderStatusUpdatesTable() As Task
        Try
            Dim tExists = Await TableExists("OrderStatusUpdates")
            If tExists Then Exit Function
            ' Column defaults fill values on insert when none are given: DateTime gets the
            ' server's current time, RowGuid a new guid, and IsSynced 0.
            Await SqlExecuteAsync("Create Table OrderStatusUpdates(Id Int Identity Primary Key, CallCenterTicketId Int, PosOrderId Int, OrderStatusId Int, " &
                                  "StoreId NVarChar(36), [DateTime] DateTime2(7) Default GetDate(), [Note] NVarChar(255), UserName NVarChar(50), CustomerInfo NVarChar(255), " &
                                  "RowGuid UniqueIdentifier Default NewId(), IsSynced Bit Default 0, MerchantId NVarChar(36))")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the Mapping settings category, with parent category 34, and eleven settings under it:
    ''' four numeric, two boolean and five string.
    ''' </summary>
    Private Async Function AddDeliveryMappingSettings() As Task
        Try
            'Add Location Settings Types Id field
            Await AddLocationSettingsTypesIdField()

            Using db = New AppDBContext
                Dim standardLocationSettingsType = New LocationSettingsType With {.RowGuid = Guid.NewGuid(), .IsSynced = False, .ParentCategoryId = 34, .SettingTypeDesc = "Mapping"}
                db.LocationSettingsTypes.Add(standardLocationSettingsType)
                ' This first save lets the database assign the new type's Id. Entity Framework
                ' writes the key back onto the entity, and the next line reads it. Without this
                ' save, every setting would carry the default Id of 0.
                Await db.SaveChangesAsync()
                Dim mappingTypeId = standardLocationSettingsType.Id
                ' Setting values are copied from the existing sources, the _deliveries helper and
                ' GoogleMapsLegacy, so the current configuration carries over into the new rows.
                db.NumericSettings.Add(New LocationSettingsNumeric() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryMapInterface", .SettingValue = _deliveries.DeliveryMapInterfaceLegacy(), .Description = "Select the map interface method"})
                db.BooleanSettings.Add(New LocationSettingsBoolean() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryMapDisplayDistance", .SettingValue = GoogleMapsLegacy.DeliveryMapDisplayDistance(), .Description = "Display the distance from the start address to the customer location on the customer information screen."})
                db.BooleanSettings.Add(New LocationSettingsBoolean() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryTripTicketPrintDirections", .SettingValue = GoogleMapsLegacy.DeliveryTripTicketPrintDirections(), .Description = "Print turn-by-turn directions under each trip ticket order summary"})
                db.NumericSettings.Add(New LocationSettingsNumeric() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryMapStopEstimate", .SettingValue = GoogleMapsLegacy.DeliveryMapStopEstimate(), .Description = "Select the estimated time spent in minutes at each stop on the delivery"})
                db.StringSettings.Add(New LocationSettingsString() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "GoogleMapsTravelMode", .SettingValue = GoogleMapsLegacy.DeliveryMapGoogleTravelMode(), .Description = "Select the travel mode to use to determine the best route in Google Directions."})
                db.StringSettings.Add(New LocationSettingsString() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "GoogleMapsUnits", .SettingValue = GoogleMapsLegacy.DeliveryMapGoogleUnits(), .Description = "Select the units to use when displaying the distance to the customer address. Select Metric to display kilometers and meters or Imperial to display miles and feet."})
                db.NumericSettings.Add(New LocationSettingsNumeric() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryMapDistanceLimit", .SettingValue = GoogleMapsLegacy.DeliveryMapDistanceLimit(), .Description = "Select the maximum distance allowed for delivery orders (miles or kilometers). Any distance that exceeds this limit is displayed with a red background."})
                db.NumericSettings.Add(New LocationSettingsNumeric() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "GoogleMapsZoomLevel", .SettingValue = GoogleMapsLegacy.DeliveryMapGoogleZoomLevel(), .Description = "Select the default zoom level to use when generating Google maps (12-15 recommended)"})
                db.StringSettings.Add(New LocationSettingsString() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "GoogleMapsStartAddressCoordinates", .SettingValue = GoogleMapsLegacy.DeliveryMapGoogleStartAddressCoordinates(), .Description = "Enter the latitude and longitude help Google Maps identify your location. Enter the latitide first and longitude second with a comma between the values."})
                ' This value comes from the registry, read from the "Delivery" section under the
                ' same key name.
                db.StringSettings.Add(New LocationSettingsString() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "DeliveryMapLocationSuffix", .SettingValue = RegistryHelpers.RegRead("Delivery", "DeliveryMapLocationSuffix"), .Description = "Enter the country, province or region name (or any other value) that will help Google Maps identify the customer address."})
                db.StringSettings.Add(New LocationSettingsString() With {.RowGuid = Guid.NewGuid(), .HelpID = 0, .IsSynced = False, .LocationSettingsTypeId = mappingTypeId, .SettingKey = "GoogleMapsGeocodingApiKey", .SettingValue = "API_KEY", .Description = "Enter the Google Maps Geocoding API key."})
                ' All eleven settings are written in this one save. It is separate from the
                ' earlier save, so if it fails, the Mapping type row is still stored.
                Await db.SaveChangesAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the GiftCardService and LoyaltyCardService boolean rows by key. If no rows match,
    ''' the statement affects nothing and raises no error.
    ''' </summary>
    Private Async Function DeleteGiftLoyaltyCardServiceSettings() As Task
        Try
            Await SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='GiftCardService' Or SettingKey='LoyaltyCardService'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
