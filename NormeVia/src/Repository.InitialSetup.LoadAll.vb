' Loads the repository's startup state from the server. It reads a few flags and store
' identifiers, then awaits a long chain of Get loaders one after another. When skipRequired is
' False, six extra loaders run first: theme, users, languages, translations, order types and
' delivery map settings. After all loads it sets up the cloud service client and broadcasts
' BaseViewModelSetupMessage. It then tags the analytics session with a user name. The result is
' True on success and False when any step throws.
Imports System.ComponentModel
Imports LormeTia
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Messaging
Imports System.Threading.Thread
Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository
    Public Async Function InitialSetup(Optional skipRequired As Boolean = False) As Task(Of Boolean) Implements IRepository.InitialSetup
        Try
            Dim configureAwait As Boolean = False
            RegularMenuItemEditorVisible = False
            TableStatusEnabled = Await HttpClient.GetBool("TableStatusEnabled")
            ShowSubmitConfirmation = Await HttpClient.GetBool("ShowSubmitConfirmation")
            DebugLogEnabled = Await HttpClient.GetBool("DebugLogEnabled")
            MerchantId = Await HttpClient.GetString("MerchantId")
            StoreId = Await HttpClient.GetString("StoreId")
            BusinessName = Await HttpClient.GetString("BusinessName")

            ' Setting skipRequired to True skips only these six loads. Everything from the
            ' keyboard maps onward still runs, so InitialSetup(True) still loads taxes and printer
            ' settings.
            If Not skipRequired Then
                Await GetAppTheme.ConfigureAwait(configureAwait)
                Await GetUsers.ConfigureAwait(configureAwait)
                Await GetLanguageList.ConfigureAwait(configureAwait)
                Await GetTranslations.ConfigureAwait(configureAwait)
                Await GetOrderTypes.ConfigureAwait(configureAwait)
                Await GetDeliveryMapSettings.ConfigureAwait(configureAwait)
            End If

            ' Each load is awaited in turn, in this order. If one throws, the remaining loads are
            ' skipped, the outer Catch returns False, and the values already loaded stay set.
            Await GetKeyboardMapList.ConfigureAwait(configureAwait)
            Await GetWordFilters.ConfigureAwait(configureAwait)
            Await GetOrderEventDefinitions.ConfigureAwait(configureAwait)
            Await GetTitleBar.ConfigureAwait(configureAwait)
            Await GetPermissionsList.ConfigureAwait(configureAwait)
            Await GetPermissionsMap.ConfigureAwait(configureAwait)
            Await GetTransactionButtons.ConfigureAwait(configureAwait)
            Await GetTaxes.ConfigureAwait(configureAwait)

            Await GetCustomerTypes.ConfigureAwait(configureAwait)


            Await GetDeliveryZones.ConfigureAwait(configureAwait)
            Await GetRemovedItemReasons.ConfigureAwait(configureAwait)
            Await GetPhoneFormatSettings.ConfigureAwait(configureAwait)
            Await GetNoSaleReasons.ConfigureAwait(configureAwait)
            Await GetRefundReasons.ConfigureAwait(configureAwait)


            Await GetSeatingCharts.ConfigureAwait(configureAwait)
            Await GetEventPricing.ConfigureAwait(configureAwait)
            Await GetDiscounts.ConfigureAwait(configureAwait)
            Await GetDiscountAssignments.ConfigureAwait(configureAwait)

            Await GetReceiptPrinterSettings.ConfigureAwait(configureAwait)
            Await GetPrepPrinterSettings.ConfigureAwait(configureAwait)
            Await GetLabelPrinterSettings.ConfigureAwait(configureAwait)
            Await GetLabelPrinterDeviceSettings.ConfigureAwait(configureAwait)
            Await GetCreditCardSignatureSlipSettings.ConfigureAwait(configureAwait)
            Await GetVoidReasons.ConfigureAwait(configureAwait)
            Await GetForeignCurrencies.ConfigureAwait(configureAwait)
            Await GetTransactionTypes.ConfigureAwait(configureAwait)
            Await GetCustomerAccounts.ConfigureAwait(configureAwait)
            Await GetMiniReportHeaderText.ConfigureAwait(configureAwait)

            Await GetRewardsServiceSettings.ConfigureAwait(configureAwait)
            Await GetTableStatusDefinitions.ConfigureAwait(configureAwait)
            Await GetBusinessDateStartTime.ConfigureAwait(configureAwait)
            Await GetPriceRules.ConfigureAwait(configureAwait)
            Await GetAgeVerificationMethods.ConfigureAwait(configureAwait)

            Await GetCloudServiceSettings.ConfigureAwait(configureAwait)
            Await GetSevenShiftsSettings.ConfigureAwait(configureAwait)
            Await GetUberEatsSettings.ConfigureAwait(configureAwait)
            Await SetCloudServiceClient()
            ' The message goes out only after every load above has finished without an exception.
            WeakReferenceMessenger.Default.Send(New BaseViewModelSetupMessage)
            ' Analytics failures are logged here and not rethrown, so they cannot turn a completed
            ' load into a False result.
            Try
                ' When a debugger is attached, a fixed name replaces the BusinessName read at the
                ' start of setup.
                Dim UserName As String = If(Debugger.IsAttached, "Developer1", BusinessName)
                Microsoft.AppCenter.AppCenter.SetUserId(UserName)
                Microsoft.AppCenter.Analytics.Analytics.TrackEvent("Session Started - " + UserName, Nothing)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
