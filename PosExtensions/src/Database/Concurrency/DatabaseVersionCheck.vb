' Upgrades a database through changes numbered 252 to 295 in one async method; other parts of this
' partial class supply each step and UpdateDatabaseVersion. Each block compares the version passed
' in against its target, awaits its steps in order, then records that target. Blocks therefore run
' from lowest to highest target, and a database already at or past a target skips that block. The
' parameter is never changed here, so a database passed in at 260 runs every block from 261
' through 295. Any exception is logged and rethrown, which stops the remaining blocks.
Imports PosExtensions.Database.Concurrency
Imports PosExtensions.Database

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
#Region " Version 8 "
    ''' <summary>
    ''' Updates to Database Version 8
    ''' </summary>
    Public Async Function CheckDatabaseConcurrencyVersion8(currentDatabaseVersion As Integer) As Task
        ' One Try covers every block, so a failure anywhere ends the whole upgrade instead of
        ' moving on to later versions.
        Try
            'update 8 changes
            If currentDatabaseVersion < 252 Then
                ' Both steps run before 252 is stored. If the second one throws, 252 is not
                ' recorded, and both steps run again when a later call passes a value below 252.
                Await DropBarOptionalsConstraints()
                Await DropMenuCategoriesConstraints()
                ' The version is written right after each block's steps, so the stored value names
                ' the last block that finished. A later call that passes that stored value resumes
                ' with the next block.
                Await UpdateDatabaseVersion(252)
            End If

            If currentDatabaseVersion < 253 Then
                Await AlterPhoneNumberTypeField()
                Await UpdateDatabaseVersion(253)
            End If

            If currentDatabaseVersion < 254 Then
                Await AddOrderNotesTable()
                Await UpdateDatabaseVersion(254)
            End If

            If currentDatabaseVersion < 255 Then
                Await UpdateCallCenterLocationSettingsTypeId()
                Await UpdateDatabaseVersion(255)
            End If

            If currentDatabaseVersion < 256 Then
                Await UpdateOrderNotesTable()
                Await UpdateDatabaseVersion(256)
            End If

            If currentDatabaseVersion < 257 Then
                Await AddTicketsOrderStatusField()
                Await UpdateDatabaseVersion(257)
            End If

            If currentDatabaseVersion < 258 Then
                Await AddCallCenterTicketIdField()
                Await UpdateDatabaseVersion(258)
            End If

            If currentDatabaseVersion < 259 Then
                Await ResetPrintTicketVATSubtotalSetting()
                Await UpdateDatabaseVersion(259)
            End If

            If currentDatabaseVersion < 260 Then
                Await UpdateNullCallCenterTicketId()
                Await UpdateDatabaseVersion(260)
            End If

            If currentDatabaseVersion < 261 Then
                Await AddImageFields()
                Await UpdateDatabaseVersion(261)
            End If

            If currentDatabaseVersion < 262 Then
                Await AddTicketsCustomerNameField()
                Await UpdateDatabaseVersion(262)
            End If

            If currentDatabaseVersion < 263 Then
                Await RemoveForeignLanguagesProgramVersionColumn()
                Await UpdateDatabaseVersion(263)
            End If

            If currentDatabaseVersion < 264 Then
                Await RemotePrinterMenuItemLineFeedFix()
                Await UpdateDatabaseVersion(264)
            End If

            If currentDatabaseVersion < 265 Then
                Await AddWordFiltersTable()
                Await UpdateDatabaseVersion(265)
            End If

            ' Version 266 needs two steps, and both must finish before 266 is written.
            If currentDatabaseVersion < 266 Then
                Await OrderEventsTable()
                Await OrderEventDefinitionsTable()
                Await UpdateDatabaseVersion(266)
            End If

            If currentDatabaseVersion < 267 Then
                Await InsertEnterpriseFields()
                Await UpdateDatabaseVersion(267)
            End If

            ' This block repeats the steps used for 266 and 267. A database passed in below 266
            ' runs OrderEventDefinitionsTable and InsertEnterpriseFields twice in one call, while
            ' one at 267 runs each of them once here.
            If currentDatabaseVersion < 268 Then
                Await OrderEventDefinitionsTable()
                Await InsertEnterpriseFields()
                Await UpdateDatabaseVersion(268)
            End If

            If currentDatabaseVersion < 269 Then
                Await AddBackOfficeEmployeeAndPermissionEditorPermissions()
                Await UpdateDatabaseVersion(269)
            End If

            If currentDatabaseVersion < 270 Then
                Await AddStoreMessagesTable()
                Await UpdateDatabaseVersion(270)
            End If

            If currentDatabaseVersion < 271 Then
                Await FixStoreMessagesReceivedField()
                Await UpdateDatabaseVersion(271)
            End If

            If currentDatabaseVersion < 272 Then
                Await FixCallCenterPassword()
                Await UpdateDatabaseVersion(272)
            End If

            If currentDatabaseVersion < 273 Then
                Await AddRefundReasons()
                Await UpdateDatabaseVersion(273)
            End If

            If currentDatabaseVersion < 274 Then
                Await AddRefundsEndOfDayReport()
                Await UpdateDatabaseVersion(274)
            End If

            If currentDatabaseVersion < 275 Then
                Await AddOrderStatusUpdatesTable()
                Await UpdateDatabaseVersion(275)
            End If

            If currentDatabaseVersion < 276 Then
                Await AddDeliveryMappingSettings()
                Await UpdateDatabaseVersion(276)
            End If

            If currentDatabaseVersion < 277 Then
                Await DeleteGiftLoyaltyCardServiceSettings()
                Await UpdateDatabaseVersion(277)
            End If

            If currentDatabaseVersion < 278 Then
                Await AddRewardsSettings()
                Await UpdateDatabaseVersion(278)
            End If

            If currentDatabaseVersion < 279 Then
                Await AddPrepTicketServerLog()
                Await UpdateDatabaseVersion(279)
            End If

            'skipping version 280 because of distribution settings changes by control board at a customer only
            If currentDatabaseVersion < 281 Then
                ' No block targets 280, so a database at 279 or at 280 runs this step and ends at
                ' 281. This method never writes 280.
                Await FixPrepPrinterSettingsTable()
                Await UpdateDatabaseVersion(281)
            End If

            If currentDatabaseVersion < 282 Then
                ' Unlike the other steps, this call and the one for 283 below are plain statements
                ' without Await, and each version number is stored after its call.
                SetDataServiceDatabaseName()
                Await UpdateDatabaseVersion(282)
            End If

            If currentDatabaseVersion < 283 Then
                DeleteDataServiceStartupRegKey()
                Await UpdateDatabaseVersion(283)
            End If

            If currentDatabaseVersion < 284 Then
                ' Three inventory steps share version 284, and all three must complete in order
                ' before it is recorded.
                Await AddInventoryUnitAliasFields()
                Await AddInventoryCountTimeColumn()
                Await AddInventoryDailyTotalsTable()
                Await UpdateDatabaseVersion(284)
            End If

            If currentDatabaseVersion < 285 Then
                ' Five discount steps make up version 285. A throw part-way leaves the earlier
                ' steps applied but 285 unrecorded, so a later call passing a value below 285
                ' repeats the whole group.
                Await AddDiscountAssignmentsAmountColumn()
                Await AddDiscountPreTaxColumn()
                Await AddDiscountRestrictTimeColumn()
                Await AddPreTaxDiscountFields()
                Await AddDiscountAssignmentsAmountField()
                Await UpdateDatabaseVersion(285)
            End If

            If currentDatabaseVersion < 286 Then
                Await DropOnlineOrderingFields()
                Await UpdateDatabaseVersion(286)
            End If

            If currentDatabaseVersion < 287 Then
                Await DeleteRoomChargeCardSettings()
                Await UpdateDatabaseVersion(287)
            End If

            If currentDatabaseVersion < 288 Then
                ' Three drop steps form version 288, and each is awaited before the version is
                ' written.
                Await DropConstraintsOnUserTable()
                Await DropConstraintsOnOptionalGroupsTable()
                Await DropSeatingChartNameIndex()
                Await UpdateDatabaseVersion(288)
            End If

            If currentDatabaseVersion < 289 Then
                Await AlterTicketsWebOrderIdColumnType()
                Await UpdateDatabaseVersion(289)
            End If

            If currentDatabaseVersion < 290 Then
                Await AddPrepPrinterDeviceSettingFontSizeField()
                Await UpdateDatabaseVersion(290)
            End If

            If currentDatabaseVersion < 291 Then
                Await FixPrepPrinterDeviceSettingsTable()
                Await UpdateDatabaseVersion(291)
            End If

            If currentDatabaseVersion < 292 Then
                Await AddRegularMenuTimerFields()
                Await UpdateDatabaseVersion(292)
            End If

            If currentDatabaseVersion < 293 Then
                Await UpdateRecallOpenPreAuthSetting()
                Await UpdateDatabaseVersion(293)
            End If

            If currentDatabaseVersion < 294 Then
                Await AddCreditCardXmlLog()
                Await UpdateDatabaseVersion(294)
            End If

            If currentDatabaseVersion < 295 Then
                ' This last block records 295, the highest version this method can set. A database
                ' passed in at 295 or above runs no step.
                Await FixCreditCardRecordNumberFields()
                Await UpdateDatabaseVersion(295)
            End If

        Catch ex As Exception
            ' The exception is logged and rethrown, so the returned Task faults when a step
            ' does not finish and the caller runs no later step.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
