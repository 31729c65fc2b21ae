' Schema upgrade steps for DatabaseVersionCheck, each adding columns to a table through helper
' calls and then filling them with SQL run through mAdo.SqlExecuteAsync. Within each method the
' columns must be added before the Update statements that name them. Every method catches any
' exception, writes it to ErrorLog and returns normally, so a failed step leaves its remaining
' statements unrun without stopping the caller.
Imports SettingsHelpers
Imports Microsoft.VisualBasic.CompilerServices
Imports Newtonsoft.Json.Linq
Imports PosExtensions.Utilities
Imports PosExtensions.Database
Imports PosExtensions.Database.DatabaseHelpers
Imports PosExtensions.Database.TableSync

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddLineItemDiscountFields() As task
        Try

            Await AddDoubleColumn("TicketDetails", "LineItemDiscountAmount")
            Await AddIntegerFieldDefaultValue("TicketDetails", "LineItemDiscountAmount", 0)
            Await AddDoubleColumn("TicketDetails", "LineItemDiscountValue")
            Await AddIntegerFieldDefaultValue("TicketDetails", "LineItemDiscountValue", 0)
            Await AddIntegerField("TicketDetails", "LineItemDiscountType")
            Await AddIntegerFieldDefaultValue("TicketDetails", "LineItemDiscountType", 0)

            ' Sets all three new columns to 0 on every existing row. Without this, old rows would
            ' keep whatever value the new columns first held, not 0.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set LineItemDiscountAmount = 0, LineItemDiscountValue = 0, LineItemDiscountType = 0")


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddLineItemDiscountPermission() As task
        Try
            Await AddBooleanField("Permissions", "AllowLineItemDiscount")
            Await AddIntegerFieldDefaultValue("Permissions", "AllowLineItemDiscount", 1)
            ' Copies each row's AllowDiscounts into the new flag, so existing permission sets keep
            ' their current discount rights.
            Await mAdo.SqlExecuteAsync("Update Permissions Set [AllowLineItemDiscount] = [AllowDiscounts]")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddLoyaltyCardTrackFields() As task
        Try
            ' Both track columns are added only if missing, so running this method again does not
            ' add them twice.
            Dim hasTicketsValue = Await ColumnExists("Tickets", "LoyaltyCardTrack")
            If Not hasTicketsValue Then
                Await AddVarCharColumn("Tickets", "LoyaltyCardTrack", 100)
            End If

            Dim hasCustomersValue = Await ColumnExists("Customers", "LoyaltyCardTrack")
            If Not hasCustomersValue Then
                Await AddVarCharColumn("Customers", "LoyaltyCardTrack", 100)
            End If


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function AddMenuCategoriesIsRetailField() As Task
        Try
            Dim hasColumnExists = Await ColumnExists("MenuCategories", "IsRetail")
            ' All work here, including the setting delete, runs only when IsRetail is first added.
            If Not hasColumnExists Then
                Await AddBooleanField("MenuCategories", "IsRetail")
                Await AddIntegerFieldDefaultValue("MenuCategories", "IsRetail", 0)

                Await mAdo.SqlExecuteAsync("Update MenuCategories Set IsRetail = 0")

                ' Falls back to 0 when the setting is absent, so the Update then matches only a
                ' category whose id is 0.
                Dim retailItemCategoryId = Await Utilities.MiscUtilities.GetNumeric("RetailItemsCategoryId", 0)
                Await mAdo.SqlExecuteAsync("Update MenuCategories Set IsRetail = 1 Where MenuCategoryId = " & retailItemCategoryId)

                ' Removes the setting once its value has moved into IsRetail.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey LIKE 'RetailItemsCategoryId'")

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
