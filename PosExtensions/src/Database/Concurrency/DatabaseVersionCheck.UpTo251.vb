' Brings the database schema and stored settings from any version below 251 up to 251 through a
' fixed ladder of upgrade steps, each guarded by a comparison with the version the caller passes
' in. Every step whose target number is above that starting version runs its changes through
' helper routines of the partial DatabaseVersionCheck class or through direct SQL on the shared
' mAdo object, then passes its target number to UpdateDatabaseVersion. Steps run strictly in
' ascending order, so a later step can rely on earlier ones, such as the backfill at 221 relying
' on the field added at 220. Any exception ends the ladder early, is logged, and becomes a False
' result.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' currentDatabaseVersion is never reassigned, so every check compares against the starting
    ''' value rather than the version just recorded. Example: an input of 200 skips every block up
    ''' to the one for 200 and runs 201 through 251 in turn. An input of 251 or more runs nothing
    ''' and returns True. Any value below 164, including zero or a negative number, runs every
    ''' block.
    ''' </summary>
    Public Async Function CheckDatabaseConcurrencyUpTo251(currentDatabaseVersion As Integer) As Task(Of Boolean)
        ' One Try covers the whole ladder, so the first failing step stops all later steps in this
        ' call instead of letting them run against a partly upgraded schema.
        Try
            ' Within each block the change runs before UpdateDatabaseVersion, so the version
            ' number only advances after the change has finished without an exception.
            If currentDatabaseVersion < 164 Then
                ' Example: a starting version of 163 runs this block and records 164, while a
                ' starting version of 164 skips it and moves on to the check for 165.
                Await AddLabelPrintersTicketDetailsField()
                Await UpdateDatabaseVersion(164)
            End If
            If currentDatabaseVersion < 165 Then
                Await DeleteUnusedLabelPrinterSettings()
                Await UpdateDatabaseVersion(165)
            End If
            If currentDatabaseVersion < 166 Then
                Await ForeignLanguagesFieldSizeFix()
                Await UpdateDatabaseVersion(166)
            End If
            If currentDatabaseVersion < 167 Then
                Await AddQuickBooksFields()
                Await UpdateDatabaseVersion(167)
            End If
            If currentDatabaseVersion < 168 Then
                ' A Delete on a single SettingKey removes every row for that key at every
                ' location. If no rows match, it changes nothing, so the step behaves the same on
                ' a database that never had the setting.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'OrderScreenDelay'")
                Await UpdateDatabaseVersion(168)
            End If
            If currentDatabaseVersion < 169 Then
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'StartScreenDelay'")
                Await UpdateDatabaseVersion(169)
            End If
            If currentDatabaseVersion < 170 Then
                Await AddEventPricingDisableAtEndOfDayField()
                Await UpdateDatabaseVersion(170)
            End If
            If currentDatabaseVersion < 171 Then
                Await ResetUsersLanguageIDToZero()
                Await UpdateDatabaseVersion(171)
            End If
            If currentDatabaseVersion < 172 Then
                Await AddGiftCardServerLogTable()
                Await UpdateDatabaseVersion(172)
            End If
            If currentDatabaseVersion < 173 Then
                Await AddRetailFavoritesField()
                Await UpdateDatabaseVersion(173)
            End If
            ' Version 174 carries no change of its own. The block only records the number, which
            ' keeps the recorded version advancing one step at a time.
            If currentDatabaseVersion < 174 Then
                Await UpdateDatabaseVersion(174)
            End If
            If currentDatabaseVersion < 175 Then
                Await AddBarRecipeCategories()
                Await UpdateDatabaseVersion(175)
            End If
            If currentDatabaseVersion < 176 Then
                Await AddCustomerDetailsDistanceDurationFields()
                Await UpdateDatabaseVersion(176)
            End If
            If currentDatabaseVersion < 177 Then
                Await ChangeItemTypesTableSetTakeOutChargeIsOptional()
                Await UpdateDatabaseVersion(177)
            End If
            If currentDatabaseVersion < 178 Then
                Await AddTakeoutNonTaxableMenuCategoryField()
                Await UpdateDatabaseVersion(178)
            End If
            If currentDatabaseVersion < 179 Then
                Await AddRegularItemExcludeFromDiscountsField()
                Await UpdateDatabaseVersion(179)
            End If
            If currentDatabaseVersion < 180 Then
                'need to delete the old ticket fields settings--making sure the height and widths are default values
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenTicketItemNameWidth'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenColorHighlight'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenColorNormal'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenTicketFontSize'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenTicketImageId'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='ScreenTicketImageTransparency'")
                ' 180 is recorded only after all six deletes have run. If one of them throws, the
                ' earlier deletes stay done while the version stays below 180.
                Await UpdateDatabaseVersion(180)
            End If
            If currentDatabaseVersion < 181 Then
                Await AddPhoneNumberTypeField()
                Await UpdateDatabaseVersion(181)
            End If
            If currentDatabaseVersion < 182 Then
                Await AddEndShiftLogTable()
                Await UpdateDatabaseVersion(182)
            End If
            If currentDatabaseVersion < 183 Then
                Await ClearPizzaDiscountAssignments()
                Await UpdateDatabaseVersion(183)
            End If
            If currentDatabaseVersion < 184 Then
                Await AddRecallSettledAndArchivedPermissions()
                Await UpdateDatabaseVersion(184)
            End If
            If currentDatabaseVersion < 185 Then
                Await AddCustomerDetailsFields()
                Await UpdateDatabaseVersion(185)
            End If
            If currentDatabaseVersion < 186 Then
                Await AddAgeVerificationTables()
                Await UpdateDatabaseVersion(186)
            End If
            If currentDatabaseVersion < 187 Then
                Await AddModifierRowColumnFields()
                Await UpdateDatabaseVersion(187)
            End If
            If currentDatabaseVersion < 188 Then
                Await AddMenuCategoriesRowsColumnsFields()
                Await UpdateDatabaseVersion(188)
            End If
            If currentDatabaseVersion < 189 Then
                Await AddEmployeeFingerprintsTable()
                Await UpdateDatabaseVersion(189)
            End If
            If currentDatabaseVersion < 190 Then
                Await AddForeignLanguagesScreenKeyField()
                ' Both changes belong to version 190. If the second one throws, the first stays
                ' applied but 190 is not recorded, so a later call with the same starting version
                ' would run the first change again.
                Await ChangeRemotePrinterLocationTypeTypeDescription()
                Await UpdateDatabaseVersion(190)
            End If
            If currentDatabaseVersion < 191 Then
                Await AddBarItemExcludeFromDiscountsField()
                Await UpdateDatabaseVersion(191)
            End If
            If currentDatabaseVersion < 192 Then
                Await AddInventoryPermissions()
                Await UpdateDatabaseVersion(192)
            End If
            If currentDatabaseVersion < 193 Then
                Await AddTabletServerTicketTables()
                Await UpdateDatabaseVersion(193)
            End If
            If currentDatabaseVersion < 194 Then
                ' The pattern contains no % or _ wildcard, so LIKE here matches only that exact
                ' key, just as = would.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey LIKE 'ReprintDriverTicketsDefaultValue'")
                Await UpdateDatabaseVersion(194)
            End If
            If currentDatabaseVersion < 195 Then
                Await AddDrawerResetIdFields()
                ' Two unrelated changes share version 195. Both must complete before the version
                ' is recorded.
                Await AddMicrosoftLanguageCodeIdField()
                Await UpdateDatabaseVersion(195)
            End If
            If currentDatabaseVersion < 196 Then
                Await AddMenuCategoriesIsRetailField()
                Await UpdateDatabaseVersion(196)
            End If
            If currentDatabaseVersion < 197 Then
                Await AddFlowDirectionLanguageField()
                Await UpdateDatabaseVersion(197)
            End If
            If currentDatabaseVersion < 198 Then
                Await AddVerifonePointCreditCardTransactionFields()
                Await UpdateDatabaseVersion(198)
            End If
            If currentDatabaseVersion < 199 Then
                Await AddGiftCardPermissionsFields()
                Await UpdateDatabaseVersion(199)
            End If
            If currentDatabaseVersion < 200 Then
                ' Version 200 bundles four steps: two report definition inserts, a permission, and
                ' new fields. They all run in this order before 200 is recorded.
                Await InsertCompsEndOfDayReportDefinition()
                Await InsertLineItemDiscountsEndOfDayReportDefinition()
                Await AddLineItemDiscountPermission()
                Await AddLineItemDiscountFields()
                Await UpdateDatabaseVersion(200)
            End If
            If currentDatabaseVersion < 201 Then
                Await AddCustomReportFields()
                Await UpdateDatabaseVersion(201)
            End If
            If currentDatabaseVersion < 202 Then
                Await AddOriginalPriceTicketDetailsField()
                Await AddTabletServerCustomerReceiptsPrinterIdField()
                Await UpdateDatabaseVersion(202)
            End If
            If currentDatabaseVersion < 203 Then
                Await AddOrderTypesIncludeMinimumTipField()
                Await AddTimeSheetTipableSalesField()
                Await UpdateDatabaseVersion(203)
            End If
            If currentDatabaseVersion < 204 Then
                Await AddTicketDetailsInventoryAddedQtyField()
                Await UpdateDatabaseVersion(204)
            End If
            If currentDatabaseVersion < 205 Then
                Await AddEndShiftDepositsOffsetField()
                Await UpdateDatabaseVersion(205)
            End If
            If currentDatabaseVersion < 206 Then
                Await AddAllowWeightChangePermission()
                Await UpdateDatabaseVersion(206)
            End If
            If currentDatabaseVersion < 207 Then
                ' Renames the transaction type row with id 15 in place. The N prefix makes both
                ' literals Unicode strings. If no row has id 15, nothing is updated and 207 is
                ' still recorded.
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactionTypes Set CCTransactionType = N'Zero Auth', CCTransactionTypeAbb = N'ZERO' Where CCTransactionTypeId = 15")
                Await UpdateDatabaseVersion(207)
            End If
            If currentDatabaseVersion < 208 Then
                ' Three steps share version 208. The timestamp fields are dropped first, before
                ' the ErpId and call center fields are added.
                Await DropFieldSSMA_TimeStampFields()
                Await AddErpIdFields()
                Await AddOrderTypesCallCenterEnabledField()
                Await UpdateDatabaseVersion(208)
            End If
            If currentDatabaseVersion < 209 Then
                Await AddBlockedPhoneNumbersTable()
                Await UpdateDatabaseVersion(209)
            End If
            If currentDatabaseVersion < 210 Then
                Await AddInventoryUsageUserIdField()
                Await UpdateDatabaseVersion(210)
            End If
            If currentDatabaseVersion < 211 Then
                Await UpdateOrderEntryNameButtonSetting()
                Await UpdateDatabaseVersion(211)
            End If
            If currentDatabaseVersion < 212 Then
                ' The constraint is dropped before the column because SQL Server refuses to drop a
                ' column that a constraint such as a default still depends on. Reversing these two
                ' calls would make the DropField call fail.
                Await DropConstraint("VoidReasons", "HideButton")
                Await DropField("VoidReasons", "HideButton")
                Await UpdateDatabaseVersion(212)
            End If
            If currentDatabaseVersion < 213 Then
                Await AddSettingsHelpIdField()
                Await UpdateDatabaseVersion(213)
            End If
            If currentDatabaseVersion < 214 Then
                Await ReplaceEmptyReportDefinitions()
                Await UpdateDatabaseVersion(214)
            End If
            If currentDatabaseVersion < 215 Then
                Await AddRevenueCenterFields()
                Await UpdateDatabaseVersion(215)
            End If
            If currentDatabaseVersion < 216 Then
                Await DropRemoteDisplayLogConstraints()
                Await UpdateDatabaseVersion(216)
            End If
            If currentDatabaseVersion < 217 Then
                Await AddComboGroupFields()
                Await UpdateDatabaseVersion(217)
            End If
            If currentDatabaseVersion < 218 Then
                Await AddBackOfficeDeletePermission()
                Await UpdateDatabaseVersion(218)
            End If
            If currentDatabaseVersion < 219 Then
                Await DeletePCchargeCashiersTable()
                Await UpdateDatabaseVersion(219)
            End If
            If currentDatabaseVersion < 220 Then
                Await AddTicketDetailsActualQtyField()
                Await UpdateDatabaseVersion(220)
            End If
            If currentDatabaseVersion < 221 Then
                ' This backfill runs one version after 220 added ActualQuantity, so the column is
                ' guaranteed to exist. Only null rows are touched, which leaves any value already
                ' written intact. The second statement sets settings type 19's description and
                ' makes its ParentCategoryId equal to its own id, 19.
                Await mAdo.SqlExecuteAsync("Update TicketDetails Set ActualQuantity=Quantity Where ActualQuantity Is Null")
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set SettingTypeDesc='On-Screen Clock', ParentCategoryId=19 Where LocationSettingsTypeId=19")
                Await UpdateDatabaseVersion(221)
            End If
            If currentDatabaseVersion < 222 Then
                Await AddHtmlTemplatesTable()
                Await UpdateDatabaseVersion(222)
            End If
            If currentDatabaseVersion < 223 Then
                Await AddScheduleShiftsColorField()
                Await UpdateDatabaseVersion(223)
            End If
            If currentDatabaseVersion < 224 Then
                Await AddBackOfficeCloudPermission()
                Await AddCloudLocationSettingTypeID()
                Await UpdateDatabaseVersion(224)
            End If
            ' Four separate changes are grouped under 225. A failure in any of them leaves 225
            ' unrecorded, even though the earlier changes in the block have already been applied.
            If currentDatabaseVersion < 225 Then
                Await AddNutritionInfoTable()
                Await RenameIngredientAbbreviationsLocationType()
                Await DeleteUnusedCloudSettings()
                Await AddRegularMenuOnlineOrderingFields()
                Await UpdateDatabaseVersion(225)
            End If
            If currentDatabaseVersion < 226 Then
                Await AddAdjustQuantityPermission()
                Await UpdateDatabaseVersion(226)
            End If
            If currentDatabaseVersion < 227 Then
                Await AddMenuItemBannerAndWebPriceFields()
                Await UpdateDatabaseVersion(227)
            End If
            If currentDatabaseVersion < 228 Then
                Await AddTicketDetailsGuestNameItemNotesFields()
                Await UpdateDatabaseVersion(228)
            End If
            If currentDatabaseVersion < 229 Then
                Await AddCustomerUserNameField()
                Await UpdateDatabaseVersion(229)
            End If
            If currentDatabaseVersion < 230 Then
                Await AddOnlineOrderingDeliveryZones()
                Await AddTransactionExtendedInfoField()
                Await UpdateDatabaseVersion(230)
            End If
            If currentDatabaseVersion < 231 Then
                Await AddLoyaltyCardTrackFields()
                Await AddPermissionsShowOnServerTransferListField()
                Await UpdateDatabaseVersion(231)
            End If
            If currentDatabaseVersion < 232 Then
                ' Called with Call rather than Await, so the update to 232 follows as soon as this
                ' call returns.
                Call SetDatacapDefaultTransactionType()
                Await UpdateDatabaseVersion(232)
            End If
            If currentDatabaseVersion < 233 Then
                Await DeleteUnusedCloudServiceSettings()
                Await UpdateDatabaseVersion(233)
            End If
            If currentDatabaseVersion < 234 Then
                Await AddSqlScriptsTable()
                Await UpdateDatabaseVersion(234)
            End If
            If currentDatabaseVersion < 235 Then
                Await FixHotelInterfaceLocationSettingsType()
                Await UpdateDatabaseVersion(235)
            End If
            If currentDatabaseVersion < 236 Then
                Await ChangeSeatingChartDesignerPermissionToBoolean()
                Await UpdateDatabaseVersion(236)
            End If
            If currentDatabaseVersion < 237 Then
                Await AddTicketDetailsIsSpecialPriceField()
                Await UpdateDatabaseVersion(237)
            End If
            If currentDatabaseVersion < 238 Then
                Await AddUserIdAuditFields()
                Await UpdateDatabaseVersion(238)
            End If
            If currentDatabaseVersion < 239 Then
                ' Copies the registry value of PrintSignatureSlips into
                ' PrintSignatureSlipsGratuity under the CreditCards section, so the new setting
                ' starts out matching the existing one. This step touches only the registry, yet
                ' it still advances the database version to 239.
                Call RegWrite("CreditCards", "PrintSignatureSlipsGratuity", RegRead("CreditCards", "PrintSignatureSlips"))
                Await UpdateDatabaseVersion(239)
            End If
            If currentDatabaseVersion < 240 Then
                Await UpdateTranslationScreenIDsAndRemoveDuplicates()
                Await UpdateDatabaseVersion(240)
            End If
            If currentDatabaseVersion < 241 Then
                ' ALTER COLUMN redefines ItemName as NVarChar(50). If any stored value were longer
                ' than 50 characters, SQL Server would reject the statement, and the method would
                ' log the error and return False with the version left at 240.
                Await mAdo.SqlExecuteAsync("Alter Table RemoteDisplayLog Alter Column ItemName NVarChar(50)")
                Await UpdateDatabaseVersion(241)
            End If
            If currentDatabaseVersion < 242 Then
                Await DeleteUnusedBooleanSettings()
                Await UpdateDatabaseVersion(242)
            End If
            If currentDatabaseVersion < 243 Then
                Await AddChangeDrawerStartAmountPermission()
                Await UpdateDatabaseVersion(243)
            End If
            'Important note-we skipped to version 246 to replace the 246 database version release of the default V8 database with version 249
            'New field in the registry so we don't assume it's always good.  Add a version to update the registry whenever a version change does a default database replacement.  This version check should do it automatically.
            If currentDatabaseVersion < 246 Then
                ' There are no checks for 244 or 245. A database starting at 243, 244 or 245 runs
                ' this block and its version moves straight to 246.
                Await DeleteUnusedNumericSettings()
                Await DeleteUnusedStringSettings()
                Await UpdateDatabaseVersion(246)
            End If
            If currentDatabaseVersion < 247 Then
                Await AddAllowEditCustomerPermission()
                Await UpdateDatabaseVersion(247)
            End If
            If currentDatabaseVersion < 248 Then
                Await AddNotesTable()
                Await UpdateDatabaseVersion(248)
            End If
            If currentDatabaseVersion < 249 Then
                Await AddCustomerBlockFieldAndPermission()
                Await UpdateDatabaseVersion(249)
            End If
            If currentDatabaseVersion < 250 Then
                Await UpdateTicketTextSplitSetting() 'Of 100, 80 to default 17, 14
                Await DropActualQuantityField() 'This came back.  ActualQuantity isn't obsolete, but it's only for report printing.  It's the top line of the same column with formatting, and the bottom line is the regular value
                Await DropSplitEvenQtyField()
                ' The setting update and both field drops must all finish before 250 is recorded.
                ' A failure in any one of them leaves the version at 249.
                Await UpdateDatabaseVersion(250)
            End If
            If currentDatabaseVersion < 251 Then
                ' This is the last step, so 251 is the highest version this method ever records.
                Await DropUnusedAppearanceFields()
                Await UpdateDatabaseVersion(251)
            End If

            ' True is reached only after every check has been evaluated and every applicable step
            ' has completed without an exception. This includes the case where nothing needed to
            ' run.
            Return True
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller learns of the failure only
            ' through the False result. The stored version stays at the last number successfully
            ' passed to UpdateDatabaseVersion.
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
