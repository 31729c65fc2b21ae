' Brings a database forward from the version number it is given to version 364 by running ordered
' groups of schema and data patches, one group per version from 296 up. Each group is guarded by a
' comparison with the unchanged input number, so every group above that number runs in ascending
' order, and a number of 364 or more runs none. After a group's patches finish,
' UpdateDatabaseVersion records that group's number, so the stored version climbs by one for each
' completed group. Some groups first post a ProgramConcurrencyMessage through the default
' WeakReferenceMessenger so that listeners can show progress text. The first exception stops the
' chain and is logged before it is passed back to the awaiting caller.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace Database.Concurrency

    Partial Public Class DatabaseVersionCheck

        ''' <summary>
        ''' currentDatabaseVersion is only read, never reassigned, so every guard below compares
        ''' against the value the caller passed in, not against what UpdateDatabaseVersion has just
        ''' written. For example, a value of 320 skips the groups for 296 through 320 and runs the
        ''' groups for 321 through 364, writing 321, 322 and so on up to 364. A value of 295 or
        ''' lower runs all 69 groups. Each patch is awaited before the next one starts, so no two
        ''' patches run at once within one call.
        ''' </summary>
        Public Async Function CheckDatabaseConcurrency(ByVal currentDatabaseVersion As Integer) As Task

            ' A single Try covers every group, so a failure in any patch skips all later patches
            ' and all later version writes, instead of moving on to the next group.
            Try

                'Database version 296 patches
                If currentDatabaseVersion < 296 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Combining customers database tables"
                                                                })

                    ' This patch is awaited before the version write below. If it throws, 296 is
                    ' not recorded, and the next call with a value under 296 starts this group
                    ' again.
                    Await CombineCustomersTables()

                    ' The version is written only after the group's patches succeed, and the
                    ' number matches the guard above. Every later group follows the same pattern,
                    ' so the recorded value names the last group that fully completed.
                    Await UpdateDatabaseVersion(296)

                End If

                'Database version 297 patches
                If currentDatabaseVersion < 297 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding table status definitions"
                                                                })

                    ' In this group a progress message is sent before each awaited patch, three
                    ' times in turn. The text a listener receives therefore describes the step
                    ' that is about to run.
                    Await AddTableStatusDefinitions()

                    'Patch number 2
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding reservations database table"
                                                                })

                    ' This runs after AddTableStatusDefinitions in the same group. The awaits are
                    ' strictly sequential, so this patch starts only once the earlier patch's task
                    ' has completed.
                    Await AddReservations()

                    'Patch number 3
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding text messages database table"
                                                                })

                    ' This is the last patch in group 297. Its message is the most recent one sent
                    ' when group 298 begins, because group 298 sends none.
                    Await AddTextMessagesTable()

                    ' The version is written once per group. A failure in patch 2 or 3 therefore
                    ' leaves the stored version at 296 or lower, and a later call with that value
                    ' runs patch 1 again on a database where it has already run.
                    Await UpdateDatabaseVersion(297)

                End If

                'Database version 298 patches \\
                If currentDatabaseVersion < 298 Then

                    'Patch number 1
                    Await AddLocationSettingsTypesIdField()

                    'Patch number 2
                    Await AddTransactorLocationSettingsType()

                    'Patch number 3
                    Await AddCallCenterStoresEmailField()

                    ' No ProgramConcurrencyMessage is sent for group 298. If groups 297 and 298
                    ' run in the same call, the last text a listener received during these three
                    ' patches is "Adding text messages database table".
                    Await UpdateDatabaseVersion(298)

                End If

                'Database version 299 patches
                If currentDatabaseVersion < 299 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Updating mobile app settings"
                                                                })

                    ' This is the only patch in group 299, and it is announced by the message just
                    ' before it.
                    Await AddMobileAppsLocationSettingsType()

                    ' After this write, a later call that passes 299 skips everything up to here
                    ' and starts at group 300.
                    Await UpdateDatabaseVersion(299)

                End If

                'Database version 300 patches
                If currentDatabaseVersion < 300 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding receipt templates database table"
                                                                })

                    ' Group 300 has five patches, but only this first one is announced. Patches 2
                    ' through 5 run with no newer message sent.
                    Await AddReceiptTemplatesTable()

                    'Patch number 2
                    Await AddTicketDetailsLanguage2Field()

                    'Patch number 3
                    Await IncreaseTicketDetailsItemNameSize()

                    'Patch number 4
                    Await DeleteTwilioSettings()

                    'Patch number 5
                    Await DeleteSMTPSettings()

                    ' This write comes after DeleteSMTPSettings, so a failure in any of the five
                    ' patches keeps the stored version at 299 or lower, and the whole group runs
                    ' again on the next call with that value.
                    Await UpdateDatabaseVersion(300)

                End If

                'Database version 301 patches
                If currentDatabaseVersion < 301 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding menu item counters database table"
                                                                })

                    ' This single patch is announced by the message above it. Groups 302 and 304
                    ' that follow send no message of their own.
                    Await AddMenuItemCounterTable()

                    ' Recording 301 here separates this patch from the setting deletion in group
                    ' 302, so a failure there does not repeat this patch on the next call.
                    Await UpdateDatabaseVersion(301)

                End If

                'Database version 302 patches
                If currentDatabaseVersion < 302 Then

                    'Patch number 1
                    Await DeleteLocationSetting("b", "ServerBankingCreditCardTipsDeductFee")

                    ' The two string arguments are passed to DeleteLocationSetting exactly as
                    ' written. This group posts no progress text.
                    Await UpdateDatabaseVersion(302)

                End If

                'Database version 303 patches
                If currentDatabaseVersion < 303 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding email messages database table"
                                                                })

                    ' This is the only announced patch between groups 302 and 305, so its text is
                    ' the last message sent while groups 304 and 305 start, unless group 305's own
                    ' message has already gone out.
                    Await AddEmailMessagesTable()

                    ' This write happens before group 304 is checked, so the stored version
                    ' already reads 303 if UpdateEmailReplyToAddressSettingTypeId throws.
                    Await UpdateDatabaseVersion(303)

                End If

                'Database version 304 patches
                If currentDatabaseVersion < 304 Then

                    'Patch number 1
                    Await UpdateEmailReplyToAddressSettingTypeId()

                    ' This write follows UpdateEmailReplyToAddressSettingTypeId, the only patch in
                    ' group 304.
                    Await UpdateDatabaseVersion(304)

                End If

                'Database version 305 patches
                If currentDatabaseVersion < 305 Then

                    'Patch number 1
                    WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage With {
                                                                .Message = "Adding credit card fees field to transactions database table"
                                                                })

                    ' Group 305 announces the credit card fees field.
                    ' AddTransactionsCashDiscountField, which follows, runs with no newer message
                    ' sent.
                    Await AddTransactionsCreditCardFeesField()

                    'Patch number 2
                    Await AddTransactionsCashDiscountField()

                    ' Both transaction field patches must complete before 305 is stored. If the
                    ' cash discount step fails, the fees step runs again on the next call.
                    Await UpdateDatabaseVersion(305)

                End If

                'Database version 306 patches
                If currentDatabaseVersion < 306 Then

                    'Patch number 1
                    Await AddOrderTypeRewardsPromptField()

                    ' This write follows AddOrderTypeRewardsPromptField, the only patch in group
                    ' 306.
                    Await UpdateDatabaseVersion(306)

                End If

                'Database version 307 patches
                If currentDatabaseVersion < 307 Then

                    'Patch number 1
                    Await AddCustomerSinceField()

                    'Patch number 2
                    Await SetNewOrderTransactionColors()

                    ' This write follows AddCustomerSinceField and SetNewOrderTransactionColors.
                    ' Group 308 runs AddCustomerSinceDefaultValue only after this write, so on a
                    ' database that starts below 307 the field step comes before the default value
                    ' step.
                    Await UpdateDatabaseVersion(307)

                End If

                'Database version 308 patches
                If currentDatabaseVersion < 308 Then

                    'Patch number 1
                    Await AddCustomerSinceDefaultValue()

                    ' Recording 308 on its own means a later failure in group 309 does not repeat
                    ' AddCustomerSinceDefaultValue.
                    Await UpdateDatabaseVersion(308)

                End If

                'Database version 309 patches
                If currentDatabaseVersion < 309 Then

                    'Patch number 1
                    Await UpdateCustomerAccountBarcodeField()

                    ' This write follows UpdateCustomerAccountBarcodeField. From this group
                    ' through 364, no ProgramConcurrencyMessage is sent.
                    Await UpdateDatabaseVersion(309)

                End If

                'Database version 310 patches
                If currentDatabaseVersion < 310 Then

                    'Patch number 1
                    Await AddShortLongReceiptTemplates()

                    ' This write follows AddShortLongReceiptTemplates. On a database that starts
                    ' below 300, group 300's AddReceiptTemplatesTable has already run earlier in
                    ' the same call.
                    Await UpdateDatabaseVersion(310)

                End If

                'Database version 311 patches
                If currentDatabaseVersion < 311 Then

                    'Patch number 1
                    Await AddCustomerDetailsTable()

                    ' On a database that starts below 311, AddCustomerDetailsTable runs before
                    ' group 316's AddCustomerDetailsLocationNameField and group 331's
                    ' AddCustomerDetailsMerchantIdField, because the groups run in ascending
                    ' order.
                    Await UpdateDatabaseVersion(311)

                End If

                'Database version 312 patches
                If currentDatabaseVersion < 312 Then

                    'Patch number 1
                    Await RemoveTicketDetailsItemStatusIdForeignKey()

                    'Patch number 2
                    Await MoveCustomerInfoScreenSettings()

                    'Patch number 3
                    Await UpdateCustomerAddressReceiptTokens()

                    ' There are three patches in order: the foreign key removal, then the settings
                    ' move, then the token update. A failure in the third leaves 311 recorded, and
                    ' the first two run again on the next call with that value.
                    Await UpdateDatabaseVersion(312)

                End If

                'Database version 313 patches
                If currentDatabaseVersion < 313 Then

                    'Patch number 1
                    Await MigrateNamedColorsToHex()

                    ' This write follows MigrateNamedColorsToHex, the only patch in group 313.
                    Await UpdateDatabaseVersion(313)

                End If

                'Database version 314 patches
                If currentDatabaseVersion < 314 Then

                    'Patch number 1
                    Await AddTableManagementSettingsType()

                    ' This write follows AddTableManagementSettingsType. Group 324 later adds a
                    ' table management button setting and permission in the same ascending run.
                    Await UpdateDatabaseVersion(314)

                End If

                'Database version 315 patches
                If currentDatabaseVersion < 315 Then

                    'Patch number 1
                    Await AddAndroidLoginImageSetting()

                    ' This write follows AddAndroidLoginImageSetting, the only patch in group 315.
                    Await UpdateDatabaseVersion(315)

                End If

                'Database version 316 patches
                If currentDatabaseVersion < 316 Then

                    'Patch number 1
                    Await AddCustomerDetailsLocationNameField()

                    'Patch number 2
                    Await AddChangeOrderTypePermission()

                    ' Both patches, the customer details field and the change order type
                    ' permission, must complete before 316 is stored.
                    Await UpdateDatabaseVersion(316)

                End If

                'Database version 317 patches
                If currentDatabaseVersion < 317 Then

                    'Patch number 1
                    Await DropBarPrepConstraints()

                    ' This write follows DropBarPrepConstraints, the only patch in group 317.
                    Await UpdateDatabaseVersion(317)

                End If

                'Database version 318 patches
                If currentDatabaseVersion < 318 Then

                    'Patch number 1
                    Await FixOrderTypeRemoteDisplayColors()

                    'Patch number 2
                    Await FixOrderTypeSurchargeTypeInvalidValues()

                    ' The remote display color patch runs before the surcharge type patch. A
                    ' failure in the second leaves 317 stored, so the color patch runs again next
                    ' time.
                    Await UpdateDatabaseVersion(318)

                End If

                'Database version 319 patches
                If currentDatabaseVersion < 319 Then

                    'Patch number 1
                    Await AddTicketsSplitUserIdField()

                    'Patch number 2
                    Await AddManagerViewTotalsPermission()

                    ' This write follows AddTicketsSplitUserIdField and
                    ' AddManagerViewTotalsPermission, awaited in that order.
                    Await UpdateDatabaseVersion(319)

                End If

                'Database version 320 patches
                If currentDatabaseVersion < 320 Then

                    'Patch number 1
                    Await AddScheduleDateTimeFields()

                    ' This write follows AddScheduleDateTimeFields, the only patch in group 320.
                    Await UpdateDatabaseVersion(320)

                End If

                'Database version 321 patches
                If currentDatabaseVersion < 321 Then

                    'Patch number 1
                    Await AddPermissionColors()

                    ' This write follows AddPermissionColors, the only patch in group 321.
                    Await UpdateDatabaseVersion(321)

                End If

                'Database version 322 patches
                If currentDatabaseVersion < 322 Then

                    'Patch number 1
                    Await AddPrepPrinters11To12()

                    ' On a database that starts below 322, AddPrepPrinters11To12 here runs before
                    ' group 325's PrepPrinters1112NullValueFix in the same call.
                    Await UpdateDatabaseVersion(322)

                End If

                'Database version 323 patches
                If currentDatabaseVersion < 323 Then

                    'Patch number 1
                    Await ResetForceBeverageSelection()

                    ' This write follows ResetForceBeverageSelection, the only patch in group 323.
                    Await UpdateDatabaseVersion(323)

                End If

                'Database version 324 patches
                If currentDatabaseVersion < 324 Then

                    'Patch number 1
                    Await AddTableManagementButtonSetting()

                    'Patch number 2
                    Await AddTableManagementPermission()

                    'Patch number 3
                    Await AddCallCenterMessagesButtonSetting()

                    'Patch number 4
                    Await AddCallCenterMessagesPermission()

                    ' Group 324 has four patches, so 324 is stored only after the second call
                    ' center patch completes. A failure in any of the four repeats the group from
                    ' its first patch on the next call.
                    Await UpdateDatabaseVersion(324)

                End If

                'Database version 325 patches
                If currentDatabaseVersion < 325 Then

                    'Patch number 1
                    Await PrepPrinters1112NullValueFix()

                    ' Because this group comes after group 322, the prep printer patch in 322 is
                    ' recorded before this one runs.
                    Await UpdateDatabaseVersion(325)

                End If

                'Database version 326 patches
                If currentDatabaseVersion < 326 Then

                    'Patch number 1
                    Await AddTabletReceiptPrintersTable()

                    ' This write follows AddTabletReceiptPrintersTable, the only patch in group
                    ' 326.
                    Await UpdateDatabaseVersion(326)

                End If

                'Database version 327 patches
                If currentDatabaseVersion < 327 Then

                    'Patch number 1
                    Await AddCustomPaymentTypeFields()

                    ' This write follows AddCustomPaymentTypeFields, the only patch in group 327.
                    Await UpdateDatabaseVersion(327)

                End If

                'Database version 328 patches
                If currentDatabaseVersion < 328 Then

                    'Patch number 1
                    Await AddPriceRulesTable()

                    ' AddPriceRulesTable is recorded here before groups 329, 339 and 360 run their
                    ' price rules field patches later in the same ascending sequence.
                    Await UpdateDatabaseVersion(328)

                End If

                'Database version 329 patches
                If currentDatabaseVersion < 329 Then

                    'Patch number 1
                    Await AddPriceRulesCustomerTypeField()

                    ' A database that reports 328 skips the table patch and runs only this field
                    ' patch, then the later groups.
                    Await UpdateDatabaseVersion(329)

                End If

                'Database version 330 patches
                If currentDatabaseVersion < 330 Then

                    'Patch number 1
                    Await AddQuickBooksSalesReceiptsTable()

                    ' This write follows AddQuickBooksSalesReceiptsTable. Group 342 later runs
                    ' IncreaseQuickBooksUpdateLogColumnSize.
                    Await UpdateDatabaseVersion(330)

                End If

                'Database version 331 patches
                If currentDatabaseVersion < 331 Then

                    'Patch number 1
                    Await AddCustomerDetailsMerchantIdField()

                    ' This write follows AddCustomerDetailsMerchantIdField, the only patch in
                    ' group 331.
                    Await UpdateDatabaseVersion(331)

                End If

                'Database version 332 patches
                If currentDatabaseVersion < 332 Then

                    'Patch number 1
                    Await DisableCallCenter()

                    'Patch number 2
                    Await DisableOnlineOrdering()

                    ' DisableCallCenter runs before DisableOnlineOrdering, and both must complete
                    ' before 332 is stored.
                    Await UpdateDatabaseVersion(332)

                End If

                'Database version 333 patches
                If currentDatabaseVersion < 333 Then

                    'Patch number 1
                    Await AddTransactionDetailsManagerReport()

                    ' This write follows AddTransactionDetailsManagerReport. Group 335 adds three
                    ' more manager reports after it.
                    Await UpdateDatabaseVersion(333)

                End If

                'Database version 334 patches
                If currentDatabaseVersion < 334 Then

                    'Patch number 1
                    Await AddDatacapDevicesTable()

                    ' This write follows AddDatacapDevicesTable. Group 355 later adds a Datacap
                    ' transaction log table.
                    Await UpdateDatabaseVersion(334)

                End If

                'Database version 335 patches
                If currentDatabaseVersion < 335 Then

                    'Patch number 1
                    Await AddDeliveryChargeDetailsManagerReport()

                    'Patch number 2
                    Await AddMandatoryGratuityDetailsManagerReport()

                    'Patch number 3
                    Await AddSurchargeDetailsManagerReport()

                    ' The three report patches run in order: delivery charge, mandatory gratuity,
                    ' then surcharge. The version is written only after the surcharge report.
                    Await UpdateDatabaseVersion(335)

                End If

                'Database version 336 patches
                If currentDatabaseVersion < 336 Then

                    'Patch number 1
                    Await AddTabletServerPrintJobsTable()

                    ' This write follows AddTabletServerPrintJobsTable, the only patch in group
                    ' 336.
                    Await UpdateDatabaseVersion(336)

                End If

                'Database version 337 patches
                If currentDatabaseVersion < 337 Then

                    'Patch number 1
                    Await AddDrawerResetBusinessDayLogIdField()

                    ' This write follows AddDrawerResetBusinessDayLogIdField, the only patch in
                    ' group 337.
                    Await UpdateDatabaseVersion(337)

                End If

                'Database version 338 patches
                If currentDatabaseVersion < 338 Then

                    'Patch number 1
                    Await AddSecureDeviceIdField()

                    ' This write follows AddSecureDeviceIdField, the only patch in group 338.
                    Await UpdateDatabaseVersion(338)

                End If

                'Database version 339 patches
                If currentDatabaseVersion < 339 Then

                    'Patch number 1
                    Await AddPriceRulesExcludeUpchargesField()

                    ' This write follows AddPriceRulesExcludeUpchargesField. Group 328's table
                    ' patch has already run in an earlier group of the same call when the starting
                    ' value is below 328.
                    Await UpdateDatabaseVersion(339)

                End If

                'Database version 340 patches
                If currentDatabaseVersion < 340 Then

                    'Patch number 1
                    Await AddMobileDeviceSettingsPermission()

                    ' This write follows AddMobileDeviceSettingsPermission, the only patch in
                    ' group 340.
                    Await UpdateDatabaseVersion(340)

                End If

                'Database version 341 patches
                If currentDatabaseVersion < 341 Then

                    'Patch number 1
                    Await AddManualWeightEntryPermission()

                    ' This write follows AddManualWeightEntryPermission, the only patch in group
                    ' 341.
                    Await UpdateDatabaseVersion(341)

                End If

                'Database version 342 patches
                If currentDatabaseVersion < 342 Then

                    'Patch number 1
                    Await IncreaseQuickBooksUpdateLogColumnSize()

                    ' This write follows IncreaseQuickBooksUpdateLogColumnSize, the only patch in
                    ' group 342.
                    Await UpdateDatabaseVersion(342)

                End If

                'Database version 343 patches
                If currentDatabaseVersion < 343 Then

                    'Patch number 1
                    Await AddInventoryReceivedNotesField()

                    ' This write follows AddInventoryReceivedNotesField, the only patch in group
                    ' 343.
                    Await UpdateDatabaseVersion(343)

                End If

                'Database version 344 patches
                If currentDatabaseVersion < 344 Then

                    'Patch number 1
                    Await AddCloudbedsTransactionsTable()

                    ' This write follows AddCloudbedsTransactionsTable, the only patch in group
                    ' 344.
                    Await UpdateDatabaseVersion(344)

                End If

                'Database version 345 patches
                If currentDatabaseVersion < 345 Then

                    'Patch number 1
                    Await AddDeliveryAppRegistrationsTable()

                    'Patch number 2
                    Await AddDeliveryAppTransfersTable()

                    ' The registrations table patch is awaited before the transfers table patch,
                    ' and 345 is stored after both.
                    Await UpdateDatabaseVersion(345)

                End If

                'Database version 346 patches
                If currentDatabaseVersion < 346 Then

                    'Patch number 1
                    Await AddSmsPermission()

                    'Patch number 2
                    Await AddSmsLogTable()

                    ' AddSmsPermission runs before AddSmsLogTable. If the log table step fails,
                    ' the permission step runs again on the next call.
                    Await UpdateDatabaseVersion(346)

                End If

                'Database version 347 patches
                If currentDatabaseVersion < 347 Then

                    'Patch number 1
                    Await CreateDebugLogTable()

                    ' This write follows CreateDebugLogTable, the only patch in group 347.
                    Await UpdateDatabaseVersion(347)

                End If

                'Database version 348 patches
                If currentDatabaseVersion < 348 Then

                    'Patch number 1
                    Await CreateSevenShiftsLogTable()

                    'Patch number 2
                    Await AddTicketsThirdPartyIdField()

                    ' This write follows CreateSevenShiftsLogTable and
                    ' AddTicketsThirdPartyIdField. Group 349 adds third party id fields to three
                    ' more tables.
                    Await UpdateDatabaseVersion(348)

                End If

                'Database version 349 patches
                If currentDatabaseVersion < 349 Then

                    'Patch number 1
                    Await AddUsersThirdPartyIdField()

                    'Patch number 2
                    Await AddPermissionsThirdPartyIdField()

                    'Patch number 3
                    Await AddTimeSheetThirdPartyIdField()

                    ' Three third party id fields, for users, permissions and time sheets, are
                    ' added in that order before 349 is stored.
                    Await UpdateDatabaseVersion(349)

                End If

                'Database version 350 patches
                If currentDatabaseVersion < 350 Then

                    'Patch number 1
                    Await AddTimeSheetArchivedField()

                    ' This write follows AddTimeSheetArchivedField, the only patch in group 350.
                    Await UpdateDatabaseVersion(350)

                End If

                'Database version 351 patches
                If currentDatabaseVersion < 351 Then

                    'Patch number 1
                    Await AddInventoryUsageArchivedField()

                    'Patch number 2
                    Await AddInventoryUsageTimeStampField()

                    'Patch number 3
                    Await AddInventoryShrinkagePermission()

                    'Patch number 4
                    Await AddInventoryAdjustLogTable()

                    'Patch number 5
                    Await InsertInventoryShrinkageEndOfDayReport()

                    'Patch number 6
                    Await ClearFirstDemoEmail()

                    ' Group 351 has six patches, the most of any group. For example, a failure in
                    ' ClearFirstDemoEmail leaves 350 stored, so the next call with that value runs
                    ' all five earlier inventory patches again.
                    Await UpdateDatabaseVersion(351)

                End If

                'Database version 352 patches
                If currentDatabaseVersion < 352 Then

                    'Patch number 1
                    Await DropLegacyTables()

                    'Patch number 2
                    Await FixInventoryUsageArchivedField()

                    ' On a database that starts below 351, group 351's
                    ' AddInventoryUsageArchivedField has already completed in this call before
                    ' FixInventoryUsageArchivedField runs here, after DropLegacyTables.
                    Await UpdateDatabaseVersion(352)

                End If

                'Database version 353 patches
                If currentDatabaseVersion < 353 Then

                    'Patch number 1
                    Await AddInventoryAuditLogTable()

                    ' This write follows AddInventoryAuditLogTable. Group 351 added an inventory
                    ' adjust log table in an earlier step of the same run.
                    Await UpdateDatabaseVersion(353)

                End If

                'Database version 354 patches
                If currentDatabaseVersion < 354 Then

                    'Patch number 1
                    Await AddUberEatsPermission()

                    'Patch number 2
                    Await AddTicketsUberEatsOrderIdField()

                    'Patch number 3
                    Await IncreaseTicketsCustomerNameSize()

                    ' The Uber Eats permission, the order id field and the customer name size
                    ' change run in that order. Group 356 later adds the Uber Eats transaction
                    ' button.
                    Await UpdateDatabaseVersion(354)

                End If

                'Database version 355 patches
                If currentDatabaseVersion < 355 Then

                    'Patch number 1
                    Await AddDatacapTransactionLogTable()

                    ' This write follows AddDatacapTransactionLogTable, the only patch in group
                    ' 355.
                    Await UpdateDatabaseVersion(355)

                End If

                'Database version 356 patches
                If currentDatabaseVersion < 356 Then

                    'Patch number 1
                    Await AddUberEatsTransactionButton()

                    ' This write follows AddUberEatsTransactionButton, the only patch in group
                    ' 356.
                    Await UpdateDatabaseVersion(356)

                End If

                'Database version 357 patches
                If currentDatabaseVersion < 357 Then

                    'Patch number 1
                    Await DropPermissionsAllowQuantityAdjustColumn()

                    ' This write follows DropPermissionsAllowQuantityAdjustColumn, the only patch
                    ' in group 357.
                    Await UpdateDatabaseVersion(357)

                End If

                'Database version 358 patches
                If currentDatabaseVersion < 358 Then

                    'Patch number 1
                    Await AddCustomPaymentMethodPermission()

                    ' This write follows AddCustomPaymentMethodPermission, the only patch in group
                    ' 358.
                    Await UpdateDatabaseVersion(358)

                End If

                'Database version 359 patches
                If currentDatabaseVersion < 359 Then

                    'Patch number 1
                    Await AddLabelPrintersDeviceSettingsTable()

                    ' This write follows AddLabelPrintersDeviceSettingsTable, the only patch in
                    ' group 359.
                    Await UpdateDatabaseVersion(359)

                End If

                'Database version 360 patches
                If currentDatabaseVersion < 360 Then

                    'Patch number 1
                    Await AddPriceRulesPosStationIdField()

                    ' This write follows AddPriceRulesPosStationIdField, the last of the price
                    ' rules patches in the ascending run.
                    Await UpdateDatabaseVersion(360)

                End If

                'Database version 361 patches
                If currentDatabaseVersion < 361 Then

                    'Patch number 1
                    Await AddDiscountsOneTimeField()

                    ' This write follows AddDiscountsOneTimeField, the only patch in group 361.
                    Await UpdateDatabaseVersion(361)

                End If

                'Database version 362 patches
                If currentDatabaseVersion < 362 Then

                    'Patch number 1
                    Await AddPermissionOverridesTable()

                    'Patch number 2
                    Await InsertPermissionOverridesLogEndOfDayReport()

                    ' The permission overrides table is added before the end of day report patch
                    ' that follows it, and 362 is stored after both.
                    Await UpdateDatabaseVersion(362)

                End If

                'Database version 363 patches
                If currentDatabaseVersion < 363 Then

                    'Patch number 1
                    Await IncreaseSizeOfPermissionNameColumn()

                    ' This write follows IncreaseSizeOfPermissionNameColumn, the only patch in
                    ' group 363.
                    Await UpdateDatabaseVersion(363)

                End If

                'Database version 364 patches
                If currentDatabaseVersion < 364 Then

                    'Patch number 1
                    Await AddMissingRowGuidFields()

                    ' This is the last group, so after this write the stored version is 364. A
                    ' later call that passes 364 or more skips every guard and returns a completed
                    ' task without sending any message.
                    Await UpdateDatabaseVersion(364)

                End If


            Catch ex As Exception

                ' The exception is logged and rethrown, so the returned task faults when a step
                ' does not finish. The recorded version stays below 364.
                ErrorLog.WriteErrorLog(ex)
                ' A bare Throw rethrows the same exception object with its original stack trace,
                ' so the caller sees the patch that failed rather than a trace that starts in this
                ' Catch.
                Throw

            End Try

        End Function

    End Class

End Namespace
