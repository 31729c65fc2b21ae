' Brings an older database's schema and reference data up to the layout this code expects, as part
' of the DatabaseVersionCheck partial class. PreviousDbCheck takes the stored version number and
' walks a fixed list of gated steps. Most steps call other methods of the same class, the
' DatabaseHelpers calls, or raw SQL through the shared mAdo field's SqlExecuteAsync. Each step is
' awaited before the next starts, so a later block can rely on the columns, tables and rows that
' earlier blocks create. The thresholds must stay ascending for that top-down order to hold.
Imports SettingsHelpers
Imports LormeTia.DataModels
Imports LormeTia.Utilities
Imports System.Data.SqlClient
Imports PosExtensions.Source.Database
Imports PosExtensions.Database.Methods

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Applies upgrade steps in ascending version order. Each block runs only when the stored
    ''' version is below its threshold, so a database at version 60 runs every block from the top,
    ''' and one at 151 runs none. A version with no block of its own, such as 72, 85 or 118, adds no
    ''' step here. The single Try covers every block, so the first failure skips all later steps.
    ''' The error is logged and then rethrown, so the returned task faults with it.
    ''' </summary>
    Private Async Function PreviousDbCheck(currentDatabaseVersion As Integer) As Task
        ' Nothing here wraps the steps in a transaction, so blocks that finished before a failure
        ' stay applied, and the stored version decides what runs on the next attempt.
        Try
            ' Add Server Cash Drawer
            If currentDatabaseVersion < 65 Then
                ' The column check makes the add, default and backfill safe to repeat. The payout
                ' reasons and setting changes below it still run whenever the version gate lets
                ' this block run.
                If Await DatabaseHelpers.ColumnExists("ServerDeposits", "EndShift") = False Then
                    Await AddBooleanField("ServerDeposits", "EndShift")
                    Await AddIntegerFieldDefaultValue("ServerDeposits", "EndShift", 0)
                    ' Every row that exists at upgrade time is set to 1, so deposits recorded
                    ' before the column existed count as EndShift. New rows fall back to the
                    ' default of 0 set just above.
                    Await mAdo.SqlExecuteAsync("Update ServerDeposits Set EndShift = 1")
                End If
                Await AddServerPayoutReasons()
                ' Removes the ServerJobTypeId setting row outright instead of changing its type,
                ' as is done for ServerPermissionId on the next line.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ServerJobTypeId'")
                ' Moves the ServerPermissionId row to settings type 25. Rows with other keys keep
                ' their type.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set LocationSettingsTypeId = 25 Where SettingKey = 'ServerPermissionId'")
            End If

            ' Update older PPI data. Remove PPI from the database.
            If currentDatabaseVersion < 66 Then
                ' The existence check lets the drop be skipped when the table was never created,
                ' instead of failing the whole upgrade.
                If Await TableExists("PPITransactions") Then Await DropTable("PPITransactions")
            End If

            If currentDatabaseVersion < 67 Then Await AddPaymentTypeDescriptions()

            If currentDatabaseVersion < 68 Then
                ImportCallerIdSettings()
            End If

            If currentDatabaseVersion < 69 Then Await AddMercuryCreditFields()

            If currentDatabaseVersion < 70 Then Await AddTicketDetailPrepFields()

            If currentDatabaseVersion < 71 Then Await AddCreditCardTransactionsUserIdField()

            If currentDatabaseVersion < 73 Then Await AddBarSpecialEventExcludeFields()

            If currentDatabaseVersion < 74 Then Await AddEventPricingDates()

            If currentDatabaseVersion < 75 Then Await AddCreditCardCaptureField()

            If currentDatabaseVersion < 76 Then Await AddCreditCardEnryptedFields()

            If currentDatabaseVersion < 77 Then Await AddMenuItemDateTimeFields()

            If currentDatabaseVersion < 78 Then Await AddPrepPrintTable()

            ' Only the DefaultMiscItemTaxRateId row is moved, here to settings type 47.
            If currentDatabaseVersion < 79 Then Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set LocationSettingsTypeId = 47 Where SettingKey = 'DefaultMiscItemTaxRateId'")
            If currentDatabaseVersion < 80 Then Await AddRoomChargeFields()

            If currentDatabaseVersion < 81 Then
                ' The insert has no existence check, so this step depends on the version gate to
                ' run it once per database.
                Await mAdo.SqlExecuteAsync("Insert Into UiLoginButtons (ButtonDescription, Disable) Values ('iButton', 0)")
                Await DatabaseHelpers.AddVarCharField("Users", "iButtonSN", 75)
                ' Existing users get a single space rather than null, so code that reads iButtonSN
                ' finds a value on every row.
                Await mAdo.SqlExecuteAsync("Update Users Set iButtonSN = ' '")
            End If

            If currentDatabaseVersion < 82 Then
                ' Uses the same three-step pattern as the other flag columns: create the column,
                ' attach a default for future rows, then backfill the rows that already exist.
                Await AddBooleanField("CreditCardTransactions", "TxLogId")
                Await AddIntegerFieldDefaultValue("CreditCardTransactions", "TxLogId", 0)
                ' A default set after the column exists does not fill existing rows, so this
                ' update gives every current row the value 0.
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set TxLogId = 0")
            End If

            If currentDatabaseVersion < 83 Then Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName, ButtonPosition, ButtonImageId, AutoPrintEndOfDay, Disable) Values (15, 'Credit Card Totals', 1, 15, 0, 0)")

            If currentDatabaseVersion < 84 Then
                ' Ten menu and modifier tables get FontSize, each through
                ' AddIntegerFieldDefaultValue with default 0. This block has no separate add or
                ' backfill call.
                Await AddIntegerFieldDefaultValue("BarMenu", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("BarOptionals", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("BarPrep", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("MenuCategories", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("RegularMenu", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("Optionals", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("OptionalLevels", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("PizzaSizes", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("PizzaStyles", "FontSize", 0)
                Await AddIntegerFieldDefaultValue("PizzaIngredients", "FontSize", 0)
            End If

            If currentDatabaseVersion < 86 Then
                ' The column is added as a double so that the fractional multipliers written below
                ' can be stored.
                Await AddDoubleColumn("PizzaSizes", "InventoryMultiplier")
                Await AddIntegerFieldDefaultValue("PizzaSizes", "InventoryMultiplier", 1)
                ' Replaces the default 1 on existing rows with a value scaled by the size id. For
                ' example, id 1 gives 0.25, id 2 gives 0.5 and id 4 gives 1.0.
                Await mAdo.SqlExecuteAsync("Update PizzaSizes Set InventoryMultiplier = .25*[PizzaSizeId]")
            End If

            ' CustomerAccounts.CardNumber is added as a 50-character varchar. Existing rows are
            ' not backfilled here.
            If currentDatabaseVersion < 87 Then Await DatabaseHelpers.AddVarCharField("CustomerAccounts", "CardNumber", 50)

            If currentDatabaseVersion < 88 Then Await AddItemTypeCaptionField()

            If currentDatabaseVersion < 89 Then
                Await AddForeignCurrencyReceiptField()
                Await AddUserActionFields()
            End If

            If currentDatabaseVersion < 90 Then Await ExchangeRateFix()

            If currentDatabaseVersion < 91 Then
                Await AddBooleanField("Discounts", "ExcludeBarItems")
                Await AddIntegerFieldDefaultValue("Discounts", "ExcludeBarItems", 0)
                ' Backfills existing discounts with 0, because the default added above only covers
                ' new rows.
                Await mAdo.SqlExecuteAsync("Update Discounts Set ExcludeBarItems = 0")
            End If

            If currentDatabaseVersion < 93 Then
                Await UpdateRetailItemTypeReportCaption()
            End If

            If currentDatabaseVersion < 95 Then Await AddBackOfficeStartScreenPermission()

            If currentDatabaseVersion < 96 Then Await AddGuestSelectField()

            If currentDatabaseVersion < 97 Then Await RetailShortcutsUpdate()

            If currentDatabaseVersion < 98 Then Await BusinessDayLogHistoricalNotesNullFix()

            ' Only the UseGiftCardWebService row is moved, here to boolean settings type 41.
            If currentDatabaseVersion < 99 Then Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set LocationSettingsTypeId = 41 Where SettingKey = 'UseGiftCardWebService'")

            ' Only null values are replaced with 0. Order types that already have a category keep
            ' it.
            If currentDatabaseVersion < 100 Then Await mAdo.SqlExecuteAsync("Update OrderTypes Set DefaultMenuCategoryId = 0 Where DefaultMenuCategoryId is null")

            If currentDatabaseVersion < 102 Then Await AddBarModifierLanguageFields()

            If currentDatabaseVersion < 103 Then Await AddSrmFields()

            If currentDatabaseVersion < 104 Then
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrintTicketNumber'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterTicketId'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterShowPrice'")
                ' Rewrites the help text of the one remote-printer setting that remains after the
                ' three deletions above.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set Description = 'Set to Yes to print the date and time at the bottom of the prep ticket' Where SettingKey = 'RemotePrinterDateTime'")
            End If

            If currentDatabaseVersion < 105 Then Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketSpaceBetweenItems'")

            If currentDatabaseVersion < 106 Then Await AddCommercialCreditCardFields()

            If currentDatabaseVersion < 107 Then Await AddBarUpchargeInventory()

            If currentDatabaseVersion < 108 Then Await AddBarTabsHideField()

            If currentDatabaseVersion < 109 Then
                ' The BarMenuTaxRateId setting row is deleted before the keyboard map step, which
                ' runs only in this same version block.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'BarMenuTaxRateId'")
                Await AddKeyboardMap()
            End If

            If currentDatabaseVersion < 110 Then Await DatabaseHelpers.AddVarCharField("Tickets", "WebOrderId", 50)

            If currentDatabaseVersion < 111 Then Await AddOptionalGroupFields()

            If currentDatabaseVersion < 112 Then Await AddWebDescriptionFields()

            ' Fills only null OptionalType values with 1. Groups that already have a type are left
            ' as they are.
            If currentDatabaseVersion < 113 Then Await mAdo.SqlExecuteAsync("Update OptionalGroups Set OptionalType = 1 Where OptionalType Is Null")

            If currentDatabaseVersion < 114 Then Await AddWebImageIdField()

            ' Categories with no tax rate are given TaxRateId 1. Non-null values are untouched.
            If currentDatabaseVersion < 115 Then Await mAdo.SqlExecuteAsync("Update MenuCategories Set TaxRateId=1 Where TaxRateId Is Null")

            If currentDatabaseVersion < 116 Then Await AddWebPizzaStylesIngredients()

            ' The key is written as 'Settingkey' here, which works only if the server's collation
            ' ignores case for column names, as SQL Server's default collation does.
            If currentDatabaseVersion < 117 Then Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where Settingkey='SingleUserMode'")

            If currentDatabaseVersion < 119 Then Await AddGratuityAdjustPermissions()

            If currentDatabaseVersion < 120 Then Await AddMandatoryGratuitiesEndOfDayReport()

            If currentDatabaseVersion < 121 Then Await AddGratuityOtherUsersPermissions()

            If currentDatabaseVersion < 122 Then Await AddDelayOrderDateTimeField()

            If currentDatabaseVersion < 123 Then
                Await AddModifierGroupMaximumAllowedField()
                Await AddModifierLevelQuantityMultiplierField()
                Await AddPreventDuplicateModifierLevelField()
            End If

            If currentDatabaseVersion < 124 Then Await AddOrderEntryCashButtonPermission()

            If currentDatabaseVersion < 125 Then Await AddRemoteDisplayCustomerFields()

            If currentDatabaseVersion < 126 Then
                Await AddWebOrderStatusTable()
                Await AddWebOrderReadyTimeTable()
            End If

            If currentDatabaseVersion < 127 Then Await AddOrderStartedField()

            If currentDatabaseVersion < 128 Then Await AddInventoryUsageTables()

            If currentDatabaseVersion < 129 Then Await AddInventoryReceivedInvoiceField()

            If currentDatabaseVersion < 130 Then Await AddSplitEvenTicketDetailsField()

            If currentDatabaseVersion < 131 Then
                Await AddPayrollFields()
                Await InvalidBarTabCheck()
            End If

            If currentDatabaseVersion < 132 Then Await AddFreeDeliveryChargeField()

            If currentDatabaseVersion < 133 Then Await UpdateManualCreditButtonSettingDescriptions()

            If currentDatabaseVersion < 134 Then Await AddKeyboardMapUserDefined()

            If currentDatabaseVersion < 135 Then Await RenameSettleButtonToDelivery()
            ' This step depends on the user-defined keyboard map added by the version 134 step. A
            ' database below 135 runs both steps in that order.
            If currentDatabaseVersion < 136 Then Await AddKeyboardMapUserDefined_5()

            If currentDatabaseVersion < 137 Then
                Await AddInventoryAdjustTable()
                Await AddInventoryAdjustReasonsTable()
            End If

            If currentDatabaseVersion < 138 Then Await AddNoSaleLog()

            If currentDatabaseVersion < 139 Then
                Await AddNewNoSaleReasons()
                Await DeleteSettleScreenDelaySetting()

            End If

            If currentDatabaseVersion < 140 Then
                Await HideSettleScreenCashBankPaymentMethod()
                ' Not altering Receipt Printing. It prints either way.
            End If

            If currentDatabaseVersion < 141 Then
                Await AddDotNetButtonBackgroundStringFields()
                Await AddDotNetButtonImagePathFillStringFields()
                Await AddDotNetButtonForegroundStringFields()
                Await AddButtonImageTypeFields()
                Await AddButtonXamlImagePathFields()
                ' The table of XAML image paths is created after the button columns that refer to
                ' image paths, in the same block.
                Await AddButtonXamlImagePathsTable()
                Await AddTicketDetailsIsModifierField()
            End If

            If currentDatabaseVersion < 142 Then
                Await AddAlwaysShowBarModifiersField()
            End If

            If currentDatabaseVersion < 143 Then
                Await AddTicketsTableDeliveryChargeField()
                Await AddTicketsTableSurchargeField()
                Await AddTicketsTableManualGratuityFields()
                ' Runs after the Tickets column steps of this block and after the version 138 step
                ' that added the no-sale log.
                Await AddNoSaleLogReasonIdFix()
            End If

            If currentDatabaseVersion < 144 Then Await AddAllowBarTabOverridePermission()

            If currentDatabaseVersion < 145 Then Await AddGiftCardTypeIdField()

            If currentDatabaseVersion < 146 Then Await AddOrderTypeExactChangeCashField()

            If currentDatabaseVersion < 147 Then Await AddTimeSheetIsClockedOutBooleanField()

            If currentDatabaseVersion < 148 Then Await DropAndRecreateRemoteDisplayLog()

            If currentDatabaseVersion < 149 Then Await AddTicketsLoyaltyCardIdField()

            If currentDatabaseVersion < 150 Then Await DeleteUnusedLoyaltyCardSettings()

            ' 151 is the highest threshold, so a database at 151 or above runs no step in this
            ' method.
            If currentDatabaseVersion < 151 Then Await AddLoyaltyCardAmountRedeemedTable()

        Catch ex As Exception
            ' Logs through the extension method before the exception leaves the method. The first
            ' failing step ends the run, so only that one error is recorded.
            ex.WriteErrorLog
            ' A bare Throw rethrows the same exception object with its original stack trace, so
            ' callers see where the failing step broke.
            Throw
        End Try
    End Function

End Class
End Namespace
