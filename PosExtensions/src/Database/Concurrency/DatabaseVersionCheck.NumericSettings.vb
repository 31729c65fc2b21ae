' Removes a fixed list of rows from the LocationSettingsNumeric table as one step of the
' DatabaseVersionCheck partial class. Each statement is a literal SQL Delete sent through the
' class's mAdo field and awaited before the next one starts, so the deletes run strictly in the
' order written. The method takes no parameters and reads nothing back, so the whole key list
' lives in the code itself. Any exception stops the run at the failing statement and is passed to
' ErrorLog instead of reaching the caller.
Imports SettingsHelpers
Imports PosApi.Database
Imports PosExtensions.Database.Concurrency.Categories
Imports PosExtensions.Database.Concurrency.Items

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region " Delete Unused Numeric Settings "
    ''' <summary>
    ''' The returned Task completes normally even when a delete fails, because the Catch below
    ''' absorbs the exception, so an awaiting caller cannot tell a full run from a partial one.
    ''' Running it again does no harm: a Delete whose key matches no row removes nothing, so keys
    ''' that are already gone cost only a round trip.
    ''' </summary>
    Private Async Function DeleteUnusedNumericSettings() As Task
        ' A single Try covers every statement, so the deletes are not independent. For example, if
        ' the fourth statement throws, the first three have already taken effect and all the rest
        ' are skipped. Nothing here wraps them in a transaction, so the earlier deletes are not
        ' undone.
        Try
            ' Each Where clause compares against the whole key string, so a statement removes only
            ' rows for that exact key and leaves every other key alone.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'LocationId'")

            ' Blank lines only group the statements and have no effect on how they run. A further
            ' key can be added as another statement of the same form anywhere before the Catch.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'CallerIdPopupExitDelay'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryAlertPopupExitDelay'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ThumbnailImageWidth'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ThumbnailImageHeight'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryOrderTypeId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ClearUserActionsLogInterval'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DefaultBarMenuCategory'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryChargeTaxRateId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'LateClockInGracePeriod'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'CustomerListLengthLimit'")

            ' This block removes each RemoteDisplay-prefixed key it names, one statement per key.
            ' Any other key with that prefix that is not listed here stays in the table.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayTicketColor'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayNormalAlertColor'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayTextSize'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayNormalTextColor'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayLinesNormal'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayLinesDouble'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayLinesTriple'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayBorderColor'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayTotalsPosition'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayWarningSound'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayLateSound'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemoteDisplayWarningLateSoundInterval'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ButtonBorderColor'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ButtonAppearance'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'NormalTextSize'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ButtonColorNormal'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ButtonColorHighlight'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryStatusUpdateInterval'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryScreenForceDepositAmount'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'PaymoverTransactionId'")

            ' These statements still run in sequence. A failure in this block leaves the keys
            ' below it untouched, while the keys above it are already deleted.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RoomChargeCardTrack'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RoomChargeCardStartPosition'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RoomChargeCardLength'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'NewBarTabScreenListMaxRows'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RemotePrinterBlockCharacterSize'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenTicketImageTransparency'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenTicketImageId'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenColorNormal'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenColorHighlight'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenTicketItemNameWidth'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ScreenTicketFontSize'")

            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ModifierGroupsVisibleRows'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'ModifierItemsVisibleColumns'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'MenuItemsVisibleColumns'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'MenuItemsVisibleRows'")
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'RetailItemsCategoryId'")

            ' This is the last statement inside the Try, so it runs only if every delete before it
            ' succeeded.
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'CardsExpire'")
        Catch ex As Exception
            ' The exception is logged but not rethrown, so the caller carries on as though the
            ' cleanup had finished. The log entry is the only trace that the run stopped early.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

End Class
End Namespace
