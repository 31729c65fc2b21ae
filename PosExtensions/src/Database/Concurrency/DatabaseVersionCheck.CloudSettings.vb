' Removes a fixed set of location settings rows from the database, grouped by the table that
' stores each value type: strings, booleans and numerics. Each row is matched only by its
' SettingKey, so every row with that key is removed, whichever location it belongs to. The work
' runs as one awaited Delete statement after another through mAdo, a member this partial class
' shares with its other parts. Any failure is logged and swallowed, so the caller's await
' completes normally either way.
Imports System.IO.Ports
Imports Microsoft.Win32
Imports PosExtensions.Database.Concurrency
Imports PosExtensions.WorldPay
Imports SettingsHelpers

Namespace Database.Concurrency
    Partial Public Class DatabaseVersionCheck
        ''' <summary>
        ''' A key with no matching rows makes its Delete affect zero rows without raising an error,
        ''' so running this method again after a successful pass leaves the database unchanged.
        ''' </summary>
        Private Async Function DeleteUnusedCloudServiceSettings() As Task
            ' Statements run strictly in order, each awaited before the next starts; if one
            ' throws, control jumps to the Catch and every later delete is skipped, while the
            ' deletes already completed stay applied because nothing here rolls them back.
            Try
                ' String-valued settings. The keys are literal SQL text, so a renamed key must be
                ' changed here exactly as stored, including its case where the database collation
                ' is case sensitive.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'CloudServiceAdminEmail'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GatewayURL'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GatewayMerchantLogin'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'GatewayMerchantPassword'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'CreditCardBusinessName'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'PayPalEmail'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'PayPalCurrencyCode'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'PayPalCountryCode'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'OnlineOrderingSiteURL'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey = 'OnlineOrderingURL'")

                ' Boolean-valued settings; a key must be deleted from the table that actually
                ' holds it, since a Delete against the wrong table simply matches nothing and
                ' reports no problem.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RequireLoginToCheckout'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowItemId'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowFacebookLike'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'ShowReviewsTab'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CustomerServiceLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'OrderTrackingLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SpecialOffersLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'GalleryLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LoyaltyCardsLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'GiftCardsLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'RecentlyViewed'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'TopSellersTab'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'NewItemsTab'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SpecialsTab'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PinterestLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'TwitterLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'LinkedInLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'FacebookLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SubscribeNewsletterLink'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DeliveryEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'DineInEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'StorePickupEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PayInStoreEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PayAtDeliveryEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'CreditCardPaymentEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PayPalPaymentEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'GatewayTestMode'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'PayPalUseSandbox'")


                ' Numeric-valued settings, removed last; an error in any earlier group means these
                ' rows remain in place.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DeliveryCharge'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'DefaultMenuCategory'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'GatewayType'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey = 'FreeDeliveryMinimum'")


            Catch ex As Exception
                ' The exception is written to the error log and not rethrown, so the returned Task
                ' completes successfully and callers cannot tell a partial cleanup from a full one
                ' by its result.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

    End Class
End Namespace
