' Reads terminal settings into this view model's fields, then loads user-defined fields and
' account limit presets, copies lookup lists from the data service and chooses a map origin. Every
' step is awaited in sequence, and any exception is logged and turned into a False result rather
' than propagated.
Imports System.Drawing
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports PosExtensionsStandard
Imports NormeVia.Enums
Imports CloudClient
Imports NormeVia.General
Imports NormeVia.ViewModels.OrderEntry
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.VisualBasic

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

    Public Async Function InitialSetup() As Task(Of Boolean)

        Try

#Region "UI Settings"

            ' Each await finishes before the next setting is requested, so settings are fetched
            ' one at a time.
            CustomerInfoOrdersButton = Await GetBooleanSetting("CustomerInfoOrdersButton")
            CustomerInfoReorderButton = Await GetBooleanSetting("CustomerInfoReorderButton")
            CustomerInfoLoyaltyButton = Await GetBooleanSetting("CustomerInfoLoyaltyButton")
            CustomerInfoRewardsButton = Await GetBooleanSetting("RewardsEnabled")
            CustomerInfoRouteButton = Await GetBooleanSetting("CustomerInfoRouteButton")
            CustomerInfoMapButton = Await GetBooleanSetting("CustomerInfoMapButton")
            CustomerInfoBlockButton = Await GetBooleanSetting("CustomerInfoBlockButton")
            CustomerInfoAddressLine2 = Await GetBooleanSetting("CustomerInfoAddressLine2")
            CustomerInfoAddressLine3 = Await GetBooleanSetting("CustomerInfoAddressLine3")
            CustomerInfoAddressNotes = Await GetBooleanSetting("CustomerInfoAddressNotes")

            ' CInt rounds a fractional setting to the nearest whole number with ties to even, so
            ' 2.5 becomes 2.
            customerAccountPaymentOrderTypeId = CInt(Await GetNumericSetting("CustomerAccountPaymentOrderType"))
            itemNameLength = CInt(Await GetNumericSetting("GuestCheckItemNameWidth"))
            orderHistoryRecordLimit = CInt(Await GetNumericSetting("OrderHistoryListLimit"))
            phoneNumberVerifyLength = Await GetBooleanSetting("PhoneNumberVerifyLength")
            phoneNumberRequiredLength = CInt(Await GetNumericSetting("PhoneNumberFormatLength"))
            customerAccountExpires = CInt(Await GetNumericSetting("CustomerAccountExpires"))

            NumberPadInputLimit = CInt(Await GetNumericSetting("NumberPadInputLimit"))
            ' Kept without CInt so a fractional rounding factor survives.
            roundFactor = Await GetNumericSetting("RoundOrderTotal")

            autoCustomerLookupMinimumDigits = CInt(Await GetNumericSetting("AutoCustomerLookupMinimumDigits"))
            disableAutoCustomerPhoneLookup = Await GetBooleanSetting("DisableAutoCustomerPhoneLookup")
            wedgeScannerTerminator = Await GetStringSetting("WedgeScannerTerminator")

#End Region

            Await LoadUserDefinedFields()
            Await LoadCustomerAccountLimitPresets()

            CustomerAccountsButtonVisible = False
            ' Only the first matching button row counts; with no match DefaultIfEmpty yields
            ' False, and a Nothing Disable also reads as False, so both leave the button enabled.
            CustomerAccountsButtonEnabled = Not Dataservice.UiTransactionButtons.Where(Function(x) x.ButtonId = PosExtensions.ButtonId.CustomerAccount).Select(Function(x) x.Disable).DefaultIfEmpty(False).FirstOrDefault().GetValueOrDefault()
            SetTaxExemptList()
            EmailButtonVisible = True

            ' A new list is built so edits here leave the data service's list unchanged, unlike
            ' DeliveryZonesList, which shares the same instance.
            CustomerTypesList = New List(Of CustomerType)(Dataservice.CustomerTypesList)
            DeliveryZonesList = Dataservice.DeliveryZones

            ContinueButtonText = TT_CONTINUE

            ' VB's Trim and Len treat Nothing as an empty string, so a missing or blank value
            ' falls through to the fixed coordinates.
            If Len(Trim(Dataservice.DeliveryMapSettings.GoogleMapsStartAddressCoordinates)) > 0 Then
                MapOriginAddress = Trim(Dataservice.DeliveryMapSettings.GoogleMapsStartAddressCoordinates)
            Else
                MapOriginAddress = "37.4219985,-122.0839544"
            End If

            Return True

        Catch ex As Exception

            ' Fields assigned before the failure keep their new values.
            ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

End Class
End Namespace
