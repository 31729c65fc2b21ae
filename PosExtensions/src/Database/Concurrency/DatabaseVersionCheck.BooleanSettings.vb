' Removes obsolete on/off settings from the LocationSettingsBoolean table during the database
' version upgrade, as one member of the DatabaseVersionCheck class. It sends one fixed SQL DELETE
' per key through the class's mAdo helper, waiting for each before starting the next. A failure is
' written to the error log instead of being raised, so the version check carries on whether or not
' the cleanup finished.
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Removes every obsolete on/off setting row from LocationSettingsBoolean as part of the
    ''' version upgrade. Each key is matched exactly against SettingKey, so a key spelled
    ''' differently from the stored value deletes nothing and leaves the old row behind.
    ''' </summary>
    Private Async Function DeleteUnusedBooleanSettings() As Task
        ' One Try covers every delete, so the first statement that throws skips all keys listed
        ' after it. The method still returns normally, and the caller cannot tell whether every
        ' key was removed.
        Try
            ' A key with no matching row deletes zero rows and does not raise an error. Running
            ' this method again on a database that is already cleaned up does no harm, and that is
            ' what lets a partial run be finished later.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseOrderOptionals'")
            ' Each delete is awaited before the next one is sent, so the statements run one at a
            ' time in the listed order and never overlap on the shared mAdo object.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseItemOptionals'")
            ' These keys are removed by full name, not by pattern, so deleting PrintTicketTopLine1
            ' through 3 here leaves PrintTicketTopLine4 and 5 alone; those two have their own
            ' statements further down.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketTopLine1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketTopLine2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketTopLine3'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketBottomLine1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketBottomLine2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketBottomLine3'")
            ' Each statement removes every row whose SettingKey equals the key, so if the table
            ' holds the same key more than once, a single statement clears all of those rows.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DriverCheckInOnlyDisable'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DriverCheckInEditDisable'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowDriverStatistics'")
            ' The fourth and fifth ticket line keys sit apart from the first three. Their position
            ' only matters when an earlier statement throws, because no delete depends on the
            ' result of another.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketTopLine4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketTopLine5'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketBottomLine4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintTicketBottomLine5'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintLargeNumber'")
            ' Each of the five numbered gratuity keys needs its own statement, because the
            ' equality test matches only the full name, digit included.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintSuggestedGratuities1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintSuggestedGratuities2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintSuggestedGratuities3'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintSuggestedGratuities4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintSuggestedGratuities5'")
            ' Shared Try, worked through: if the CurrencyPreset2Enabled delete throws,
            ' CurrencyPreset1Enabled has already been removed, but presets 3 through 6 and every
            ' key below are not attempted until the method runs again.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset1Enabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset2Enabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset3Enabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset4Enabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset5Enabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CurrencyPreset6Enabled'")
            ' The key is written straight into a fixed SQL literal and no outside value enters the
            ' statement. A new key is added as one more line of the same shape.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintDriverDeliveryCharges'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowSettledTicketSelection'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SuppressTimeClockActivityReport'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseDeliveryZones'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'BarMenuEnabled'")
            ' The method does not keep whatever SqlExecuteAsync returns, so it cannot report how
            ' many of these keys were actually present in the table.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowSettledTickets'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintDeliveryChargesClockOut'")
            ' Only LocationSettingsBoolean is touched here. A row with this same key in any other
            ' table stays where it is.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DefaultDeliveryZoneTaxStatus'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'BarMenuAllowTaxIncluded'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RegularMenuAllowTaxIncluded'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RetailMenuAllowTaxIncluded'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintDiscountsOnRemoteTickets'")
            ' If the same key appears twice in the list, the second delete finds no row and
            ' removes nothing. This costs one extra statement and does no other harm.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowPermissionOverrides'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RequireClockInForOverride'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowSelfPermissionOverrides'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ServerBankingPromptStartAmount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'EnforceBarTabPreauthLimit'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SendRemoteRemovedItemAlert'")
            ' Because the exception is caught inside the method, the returned Task completes
            ' normally even after a failed delete. Callers that await it learn only that the
            ' cleanup stopped, not that it succeeded.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowDriverDeposits'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowServerDeposits'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowPartialDrawerCount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'EndOfDayDeliveriesSummary'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'EndOfDayRefundsSummary'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'BarTabsOrderAlphabetically'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AutoEndOfDayAtDrawerReset'")
            ' Taking a key out of this list stops later runs from deleting it, but it does not
            ' bring back rows that earlier runs have already removed.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowRetailPLUButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PrintPricesOnRemoteTickets'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowEndOfDayConfirmationScreen'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'OrderEntryScreenSubmitButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PreventUnscheduledClockIn'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CompressBackupFiles'")
            ' The three RemoteDisplay keys differ only by suffix. Exact matching means that each
            ' one must be listed separately, and none is removed as a side effect of another.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemoteDisplayTextBold'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemoteDisplayShowTotals'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemoteDisplayShowTotalsDoubleWide'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrintBarUpchargeAsterisk'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrintOptionalLevelAsterisk'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseGiftCardWebService'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseDefaultPrinterOnPrinterError'")
            ' Reordering these statements does not change the final table after a run where
            ' nothing fails. It changes only which keys are skipped when one statement throws.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DeletePrepTicketAlerts'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowCategorySelectButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RemotePrinterDateTime'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowHouseAccountSettle'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowDriverDeliveryCount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DeliveryScreenForceDeposit'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DriverCheckInLoggedInUserOnly'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowEventPricingOnManagerScreen'")
            ' Long key names must match the stored SettingKey character for character. A single
            ' typo leaves that row in place while the statement still succeeds with nothing
            ' deleted.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RoomChargeAutoPrintPendingSignatureSlip'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'QuebecSalesTax'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SettleScreenAllowRecall'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DriverCheckInSettleDisable'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SuppressNumberPadCurrencySymbol'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'AllowBarTabLimitOverride'")
            ' This delete is not the last one. The BetaFeaturesEnabled statement after it is
            ' inside the same Try, so a failure here also skips that key until the next run.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ReprintDriverTicketsDefaultValue'")
            ' New obsolete keys belong at the end of the list. A key placed after a statement that
            ' fails would be skipped in the same way as the others.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'BetaFeaturesEnabled'")
        Catch ex As Exception
            ' The exception is logged here and then dropped, which lets the upgrade go on past a
            ' failed cleanup. Letting it escape instead would stop whatever runs after this step.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
