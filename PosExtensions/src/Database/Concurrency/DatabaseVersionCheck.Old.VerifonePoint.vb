' Upgrades the schema for card processing. It adds request, response, station, CTroutD and
' cash-back columns to CreditCardTransactions. It also adds finer-grained card permission columns,
' seeded from the older gratuity and back-office rights, then drops the old gratuity columns and
' renames one transaction button. The steps run in a fixed order inside one Try block, so the
' first failure skips every later step but leaves the earlier changes in place. Each new
' permission must be copied from its old column before those old columns are dropped.
Imports System.Data.SqlClient
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "Version17"

    Private Async Function AddVerifonePointCreditCardTransactionFields() As Task

        Try
            Await AddNVarCharFieldMax("CreditCardTransactions", "XMLRequest")
            Await AddNVarCharFieldMax("CreditCardTransactions", "XMLResponse")

            ' The column must exist before its default is attached, and the default before the
            ' backfill below, so that old and new rows alike end up with station 1.
            Await AddIntegerField("CreditCardTransactions", "PosStationId")
            Await AddIntegerFieldDefaultValue("CreditCardTransactions", "PosStationId", 1)
            ' The default only fills rows inserted later, so existing rows are set explicitly.
            ' Only rows still empty are set, so a rerun keeps the values already stored.
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set PosStationId = 1 Where PosStationId Is Null")

            ' CTroutD follows the same add, default and backfill order with the value 0, so no
            ' existing transaction keeps a null there.
            Await AddIntegerField("CreditCardTransactions", "CTroutD")
            Await AddIntegerFieldDefaultValue("CreditCardTransactions", "CTroutD", 0)
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set CTroutD = 0 Where CTroutD Is Null")

            ' CashBack is added by a different helper than the integer columns but gets the same
            ' default of 0 and the same null backfill.
            Await AddDoubleColumn("CreditCardTransactions", "CashBack")
            Await AddIntegerFieldDefaultValue("CreditCardTransactions", "CashBack", 0)
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set CashBack = 0 Where CashBack Is Null")

            ' Permissions
            Await AddBooleanField("Permissions", "AllowCreditCardAdjust")
            ' The default of 1 only covers roles inserted later; the copy below has no Where
            ' clause, so it overwrites this column in every existing row.
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardAdjust", 1)

            ' Adjust takes its value from the old gratuity-adjust permission; Tip, TipAdjust, Void,
            ' Refund and Batch all take their value from the single old gratuity permission.
            ' A role keeps exactly the card rights it had before.
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardAdjust] = [AllowCreditCardGratuityAdjust]")

            Await AddBooleanField("Permissions", "AllowCreditCardOtherUsers")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardOtherUsers", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardOtherUsers] = [AllowCreditCardGratuityOtherUsers]")

            Await AddBooleanField("Permissions", "AllowCreditCardTip")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardTip", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardTip] = [AllowCreditCardGratuity]")

            Await AddBooleanField("Permissions", "AllowCreditCardTipAdjust")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardTipAdjust", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardTipAdjust] = [AllowCreditCardGratuity]")

            Await AddBooleanField("Permissions", "AllowCreditCardVoid")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardVoid", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardVoid] = [AllowCreditCardGratuity]")

            Await AddBooleanField("Permissions", "AllowCreditCardRefund")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardRefund", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardRefund] = [AllowCreditCardGratuity]")

            Await AddBooleanField("Permissions", "AllowCreditCardBatch")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardBatch", 1)
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardBatch] = [AllowCreditCardGratuity]")

            Await AddBooleanField("Permissions", "AllowCreditCardSettings")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowCreditCardSettings", 1)
            ' Settings is the exception: it copies the back-office configuration right, not a card
            ' right, so a role that could configure the back office can change card settings.
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowCreditCardSettings] = [AllowBackOfficeConfig]")

            ' Constraints are dropped before the fields because SQL Server will not drop a column
            ' that a constraint still depends on.
            Await DropConstraint("Permissions", "AllowCreditCardGratuityOtherUsers")
            Await DropConstraint("Permissions", "AllowCreditCardGratuityAdjust")
            Await DropConstraint("Permissions", "AllowCreditCardGratuity")
            Await DropField("Permissions", "AllowCreditCardGratuityOtherUsers")
            Await DropField("Permissions", "AllowCreditCardGratuityAdjust")
            Await DropField("Permissions", "AllowCreditCardGratuity")

            ' Only the button row with ButtonId 7 changes, and it gets the same text as both its
            ' description and its caption.
            Await mAdo.SqlExecuteAsync("Update UiTransactionButtons Set Description = 'CREDIT CARDS', ButtonCaption = 'CREDIT CARDS' Where ButtonId = 7")
        Catch ex As Exception
            ' The exception is logged and swallowed, so the returned task completes normally and
            ' the caller cannot tell that later steps were skipped.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region

End Class
End Namespace
