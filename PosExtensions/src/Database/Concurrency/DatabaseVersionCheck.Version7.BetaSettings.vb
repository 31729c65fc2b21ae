' Removes a fixed set of per-location setting rows from three tables, LocationSettingsNumeric,
' LocationSettingsStrings and LocationSettingsBoolean, by matching the SettingKey column. One
' private async method does all the work on the shared DatabaseVersionCheck instance. It sends one
' DELETE statement at a time through the mAdo field and awaits each before the next starts. An
' exception from any statement ends the run at that point and is written to the error log instead
' of reaching the caller. As a result, the returned task completes normally whether or not every
' row was removed.
Imports PosExtensions.Database
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


    ''' <summary>
    ''' Each key is a literal inside constant SQL text, so no parameters or outside input reach the
    ''' statements. Adding a key means adding one more awaited call against the table that matches
    ''' the setting's value type. A key with no rows is not an error in SQL: the DELETE affects zero
    ''' rows, so running the method twice leaves the same end state as running it once.
    ''' </summary>
    Private Async Function DeleteUnusedSettingsBeta() As Task
        ' The single Try wraps every statement, so one failure skips all later deletes. This
        ' method opens no transaction of its own, so statements that finished before the failure
        ' are not rolled back here.
        Try
            ' Each call is awaited before the next, so statements run strictly one after another
            ' on mAdo rather than at the same time; mAdo must be ready for use before this method
            ' is called.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsButtonColor1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsButtonColor2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsButtonColor3'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsButtonColor4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsButtonColor5'")

            ' Text colour keys follow the same 1 to 5 numbering as the button colour keys above
            ' and are held in the numeric table as well.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsTextColor1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsTextColor2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsTextColor3'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsTextColor4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailShortcutsTextColor5'")

            ' These are the numeric pizza keys; the Boolean pizza keys are deleted further down
            ' from their own table.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaHalfStyleFixedCharge'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaHalfStyleMultiplier'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaIngredientHalf'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaIngredientQtr'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaMenuItemImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaMenuSuggestedPriceMarkup'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaMenuTaxRateId'")

            ' The two sentinel keys hold text and so are removed from LocationSettingsStrings,
            ' while the bar-tab track key is numeric and handled further down.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BarTabNumberCardStartSentinel'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BarTabNumberCardEndSentinel'")
            ' Every key of the form ...ImageCategoryId is removed from the numeric table only.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'BarMenuItemImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'MenuGroupImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'MenuItemImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'OptionalImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PizzaMenuItemImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RecipeImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RoomLayoutImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'SeatingChartImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'WeatherImageCategoryId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'WebImageCategoryId'")

            ' The bar-tab keys span two tables: the track id is numeric, while the enable and
            ' force flags are Boolean.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'BarTabNumberCardTrackId'")
            ' From here on the table name changes between groups, so each key must be paired with
            ' the table its value type uses; a key deleted from the wrong table matches nothing
            ' and leaves the real row in place.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'EnableBarTabNumber'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ForceBarTabNumber'")

            ' More numeric keys follow. Keys beginning NCF appear in all three tables, so removing
            ' that group takes the numeric, Boolean and string deletes together.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'CumulativeRentalLimitAmount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'CumulativeRentalLimitItems'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DefaultWeatherImageId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'NCFType'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailItemsListLengthLimit'")

            ' These NCF flags pair with the NCF numeric keys just above and the NCF string keys
            ' further down.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NCFEnabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NCFPrintTop'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PizzaMenuAllowTaxIncluded'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PizzaHalfChargeHigherPrice'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PizzaMenuEnabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PizzaStylesAllowHalf'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseTableInUseIndicator'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'UseTableReservedIndicator'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ChargeEventPricingForPizzaMenu'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'MandatoryBarTabSeatSelection'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabScreenListDefault'")

            ' Every NewBarTab... key is Boolean, so this block targets LocationSettingsBoolean
            ' only.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabScreenListEnabled'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabScreenListForceAmount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabScreenListShowDuplicates'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabScreenListShowOnlyMultiple'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewBarTabSkipConfirmation'")

            ' Keys starting with Show, plus TempFilesAllUsers and TicketListScrolling, are Boolean
            ' and removed from the same table.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowMessageAlert'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowRetailPriceChangeButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowRetailSearchButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowRetailShortcuts'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowRetailSKUButton'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowTooltipsBackOffice'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowTooltipsFrontEnd'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'TempFilesAllUsers'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'TicketListScrolling'")

            ' The half and quarter keys (TopHalf, BottomLeftQuarter and so on) are stored as
            ' strings, unlike the numeric pizza keys above.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BottomHalf'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BottomLeftQuarter'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'BottomRightQuarter'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'NCFHeaderConsumer'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'NCFHeaderFinalValue'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'NCFPrefixConsumer'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'NCFPrefixFinalValue'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'TopHalf'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'TopLeftQuarter'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'TopRightQuarter'")

            ' The shortcut headings complete the numbered 1 to 5 shortcut set whose colours were
            ' removed from the numeric table at the start.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RetailShortcutsHeading1'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RetailShortcutsHeading2'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RetailShortcutsHeading3'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RetailShortcutsHeading4'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'RetailShortcutsHeading5'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = ''")


        Catch ex As Exception
            ' WriteErrorLog is called with the method's name as a label, so the log shows where
            ' the failure happened. The exception is not rethrown, so the caller carries on as if
            ' the cleanup had finished.
            ex.WriteErrorLog("DeleteUnusedSettingsBeta")
        End Try
    End Function

End Class


End Namespace
