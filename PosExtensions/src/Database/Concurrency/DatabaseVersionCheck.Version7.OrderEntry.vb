' Runs the version 7 schema steps: order-entry button permission columns, the short and long
' default receipt templates, and ticket start-time and delay columns. Each column step checks that
' the column is missing before altering the table, so running it again leaves existing data
' untouched. Every step catches its own exceptions and writes them to the error log instead of
' rethrowing, so the caller's later steps still run.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "Version 7"

    Private Async Function AddOrderEntryCashButtonPermission() As Task
        Try

            Dim fieldExists As Boolean = Await DatabaseHelpers.ColumnExists("Permissions", "OrderEntryScreenCashButton")

            If fieldExists = False Then

                Await AddBooleanField("Permissions", "OrderEntryScreenCashButton")

                Await AddIntegerFieldDefaultValue("Permissions", "OrderEntryScreenCashButton", 0)

                ' Every existing Permissions row is set to 1 so roles from before the upgrade keep
                ' the cash button, unlike the 0 handed to the default step above.
                Await mAdo.SqlExecuteAsync("Update Permissions Set OrderEntryScreenCashButton = 1")

            End If

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddOrderEntryGratuityButtonPermission() As Task
        Try

            Dim fieldExists As Boolean = Await DatabaseHelpers.ColumnExists("Permissions", "OrderEntryScreenGratuityButton")

            If fieldExists = False Then

                Await AddBooleanField("Permissions", "OrderEntryScreenGratuityButton")

                Await AddIntegerFieldDefaultValue("Permissions", "OrderEntryScreenGratuityButton", 0)

                ' Same add, default, then backfill order as the cash button permission, with the
                ' same effect for existing rows.
                Await mAdo.SqlExecuteAsync("Update Permissions Set OrderEntryScreenGratuityButton = 1")

            End If

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddShortLongReceiptTemplates() As Task
        Try

            ' One image id is shared by both templates, replacing the {{ImageId}} placeholder in
            ' each. Unlike the column steps, this step has no existence check, so running it twice
            ' inserts a second pair of template rows.
            Dim imageId = Await NewImageId()

            Dim shortReceiptTemplate = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.ReceiptShort)

            shortReceiptTemplate = Replace(shortReceiptTemplate, "{{ImageId}}", imageId.ToString)

            Dim longReceiptTemplate = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.ReceiptLong)

            longReceiptTemplate = Replace(longReceiptTemplate, "{{ImageId}}", imageId.ToString)

            Dim orderItems = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.OrderItems)
            Dim payments = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.Payments)
            Dim discounts = ReceiptTemplate.DefaultTemplate(ReceiptTemplate.DefaultTemplateType.DiscountDetails)


            ' Single quotes are doubled so template text containing apostrophes stays inside the
            ' N'...' SQL literals. Both rows share the same order items, payments and discount
            ' sections and are stored with IsDefault and IsSynced set to 1.
            Await mAdo.SqlExecuteAsync("Insert Into ReceiptTemplates (Name, Template, OrderItems, " +
                                       "Payments, DiscountDetails, IsDefault, IsSynced) " +
                                       "Values('Short Receipt Template', N'" + Replace(shortReceiptTemplate, "'", "''") + "', N'" + Replace(orderItems, "'", "''") +
                                       "', N'" + Replace(payments, "'", "''") + "', N'" + Replace(discounts, "'", "''") + "', 1, 1)")

            Await mAdo.SqlExecuteAsync("Insert Into ReceiptTemplates (Name, Template, OrderItems, " +
                                       "Payments, DiscountDetails, IsDefault, IsSynced) " +
                                       "Values('Long Receipt Template', N'" + Replace(longReceiptTemplate, "'", "''") + "', N'" + Replace(orderItems, "'", "''") +
                                       "', N'" + Replace(payments, "'", "''") + "', N'" + Replace(discounts, "'", "''") + "', 1, 1)")

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

    Private Async Function AddOrderStartedField() As Task
        Try

            Dim fieldExists As Boolean

            fieldExists = Await DatabaseHelpers.ColumnExists("Tickets", "OrderStarted")

            If fieldExists = False Then

                Await AddDateField("Tickets", "OrderStarted")

                Await AddDateFieldDefaultValue("Tickets", "OrderStarted")

                ' Existing tickets take their TimeDateStamp as their start time, so no earlier
                ' ticket is left without one.
                Await mAdo.SqlExecuteAsync("Update Tickets Set OrderStarted = [TimeDateStamp]")

            End If

            fieldExists = Await DatabaseHelpers.ColumnExists("Tickets", "DelayOrder")

            If fieldExists = False Then

                Await AddBooleanField("Tickets", "DelayOrder")

                Await AddIntegerFieldDefaultValue("Tickets", "DelayOrder", 0)

                ' Existing tickets are all marked as not delayed, matching the 0 passed to the
                ' default step.
                Await mAdo.SqlExecuteAsync("Update Tickets Set DelayOrder = 0")

            End If

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

#End Region

End Class
End Namespace
