' Removes leftover loyalty-card setting rows from the numeric, string and boolean
' location-settings tables, running each delete in turn as part of the database version check.
Imports AmigoLabels
Imports PosExtensions.Database.Concurrency.DatabaseVersionCheck
Imports PosExtensions.My.Resources
Imports SettingsHelpers

Namespace Database.Concurrency

Partial Public Class DatabaseVersionCheck
	Private Async Function DeleteUnusedLoyaltyCardSettings() As Task
		Try

			' The patterns contain no wildcards, so LIKE matches only the exact key; the deletes
			' are awaited in order, so one that throws skips all later ones.
			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey LIKE 'LoyaltyCardPurchaseAmount'")
			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey LIKE 'LoyaltyCardCouponAmount'")
			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey LIKE 'LoyaltyCardCouponExpiration'")

			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey LIKE 'LoyaltyCardStartSentinel'")
			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey LIKE 'LoyaltyCardEndSentinel'")

			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey LIKE 'LoyaltyCardTrackId'")

			Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey LIKE 'ShowLoyaltyCardPrompt'")

		Catch ex As Exception
			' The error is logged and not rethrown, so the caller sees normal completion even when
			' some rows remain.
			ex.WriteErrorLog()
		End Try
	End Function

End Class
End Namespace
