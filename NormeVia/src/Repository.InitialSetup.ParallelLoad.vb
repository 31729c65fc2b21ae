' Loads the store's settings and lookup data from the back end in two parallel batches, and builds
' the cloud service client from the cloud service settings. The load method starts every getter in
' a batch at once and waits for the whole batch before starting the next one, so the second batch
' runs only after the first has completed. Both methods log any exception and return without
' rethrowing, so startup goes on with whatever finished loading.
Imports LormeTia
Imports LormeTia.Enums
Imports WelsanexPosExtensions.Extensions
Imports CloudClient
Imports HttpClientAPI
Imports SettingsHelpers
Partial Public Class Repository
    Private Async Function AsyncTest(skipRequired As Boolean) As Task
        Try
            If Not skipRequired Then
                ' Each name in the array is invoked as the array is built, so all six tasks are
                ' already running when WhenAll receives them. If any of them fails, awaiting
                ' WhenAll rethrows that exception and control jumps to the catch, so the second
                ' batch is never started.
                Await Task.WhenAll({GetAppTheme(),
                                    GetUsers(),
                                    GetLanguageList(),
                                    GetTranslations(),                            'CalculatedExecutionOrder: #5
                                    GetOrderTypes,
                                    GetDeliveryMapSettings})
            End If
            ' This batch runs whether or not skipRequired is set. ConfigureAwait(True) resumes on
            ' the captured synchronization context, the same as a plain Await.
            Await Task.WhenAll({GetKeyboardMapList,                                       'CalculatedExecutionOrder: #7
                            GetWordFilters,
                            GetOrderEventDefinitions,
                            GetTitleBar,
                            GetPermissionsList,
                            GetPermissionsMap,
                            GetTransactionButtons,
                            GetTaxes,
                            GetCustomerTypes,
                            GetDeliveryZones,
                            GetRemovedItemReasons,
                            GetPhoneFormatSettings,                               'Needed when Processing orders
                            GetNoSaleReasons,
                            GetRefundReasons,
                            GetSeatingCharts,
                            GetEventPricing,                                      'CalculatedExecutionOrder: #8
                            GetDiscounts,            'required for barcode processing
                            GetDiscountAssignments,
                            GetReceiptPrinterSettings,                            'CalculatedExecutionOrder: #6
                            GetPrepPrinterSettings,
                            GetLabelPrinterSettings,
                            GetLabelPrinterDeviceSettings,
                            GetCreditCardSignatureSlipSettings,
                            GetVoidReasons,                               'CalculatedExecutionOrder: #9 - bound and used when a credit card is voided.
                            GetForeignCurrencies,
                            GetTransactionTypes,
                            GetCustomerAccounts,                                  'CalculatedExecutionOrder: #10.
                            GetMiniReportHeaderText,
                            GetRewardsServiceSettings,
                            GetTableStatusDefinitions,
                            GetBusinessDateStartTime,
                            GetPriceRules,
                            GetAgeVerificationMethods,
                            GetCloudServiceSettings}).ConfigureAwait(True)
        Catch ex As Exception
            ' Only the first exception from a failed WhenAll reaches this log; other failures in
            ' the same batch are not reported.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Makes the cloud service client from the store's cloud service settings and signs it in,
    ''' when gift or loyalty cards go through the cloud service and its address is set.
    ''' </summary>
    Private Async Function SetCloudServiceClient() As Task
        Try
            ' Missing settings or an empty url leave CloudServiceClient unchanged.
            If CloudServiceSettings Is Nothing OrElse String.IsNullOrEmpty(CloudServiceSettings.url) Then Exit Function
            If Not (CloudServiceSettings.GiftCardsEnabled OrElse CloudServiceSettings.LoyaltyCardsEnabled) Then Exit Function
            Dim client As New CloudClient.ClientLibrary()
            Await client.InitialSetup(CloudServiceSettings)
            ' The property is assigned only after InitialSetup completes, so a setup that throws
            ' never publishes a half-ready client.
            CloudServiceClient = client
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
