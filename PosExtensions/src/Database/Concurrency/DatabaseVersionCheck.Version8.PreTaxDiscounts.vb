' These schema-upgrade steps of the partial DatabaseVersionCheck class add discount-related
' columns and then set values on existing rows. Each step catches any exception and writes it to
' the error log, so its task completes without throwing. The last step also reads discounts
' through an Entity Framework context and splits each discount's amount across its assignment
' rows, so the Amount column must exist before that context queries it.
Imports System.Data.Entity
Imports LormeTia
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Database.Concurrency.DatabaseVersionCheck

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddDiscountRestrictTimeColumn() As Task
        Try
            ' The existence check lets this step run again without adding the column twice, and
            ' existing rows are set to 0 only when the column is first added.
            If Not Await ColumnExists("Discounts", "RestrictTime") Then
                Await AddBooleanField("Discounts", "RestrictTime")
                Await mAdo.SqlExecuteAsync("Update Discounts Set RestrictTime = 0")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddPreTaxDiscountFields() As Task
        Try
            Await AddDoubleColumn("TicketDetails", "PreTaxDiscountAmount")
            Await AddIntegerFieldDefaultValue("TicketDetails", "PreTaxDiscountAmount", 0)

            Await AddIntegerField("TicketDetails", "PreTaxDiscountType")
            Await AddIntegerFieldDefaultValue("TicketDetails", "PreTaxDiscountType", 0)
            Await AddIntegerField("TicketDetails", "PreTaxDiscountUserId")
            Await AddIntegerFieldDefaultValue("TicketDetails", "PreTaxDiscountUserId", 0)
            Await AddIntegerField("TicketDetails", "PreTaxDiscountId")
            Await AddIntegerFieldDefaultValue("TicketDetails", "PreTaxDiscountId", 0)

            Await AddIntegerField("TicketDetails", "PreTaxDiscountCount")
            Await AddIntegerFieldDefaultValue("TicketDetails", "PreTaxDiscountCount", 0)

            Await AddVarCharColumn("TicketDetails", "PreTaxDiscountName", 50)

            ' Every new numeric column is set to 0 on existing rows, while PreTaxDiscountName is
            ' left out of this update.
            Await mAdo.SqlExecuteAsync("Update TicketDetails Set PreTaxDiscountAmount = 0, PreTaxDiscountType = 0, PreTaxDiscountUserId = 0, PreTaxDiscountId = 0, PreTaxDiscountCount = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function AddDiscountAssignmentsAmountField() As Task
        Try
            Dim discountAmountList As New List(Of IntegerDoubleValuePair)
            Await AddDoubleColumn("DiscountAssignments", "Amount")
            Await AddIntegerFieldDefaultValue("DiscountAssignments", "Amount", 0)
            Await mAdo.SqlExecuteAsync("Update DiscountAssignments Set Amount = 0")
            Using db As New AppDBContext
                ' Only discounts with MenuItemAssignment set and Calculation 0 are taken, and
                ' Amount.Value throws if a matching discount has no amount, so nothing is saved.
                For Each d In db.Discounts.Where(Function(x) x.MenuItemAssignment And x.Calculation = 0).ToList
                    discountAmountList.Add(New IntegerDoubleValuePair With {.IntegerValue = d.DiscountId, .DoubleValue = d.Amount.Value})
                Next
                For Each p In discountAmountList.ToList
                    Dim discountId = p.IntegerValue
                    Dim discountAssignments = db.DiscountAssignments.
                        Where(Function(x) x.DiscountId = discountId).ToList
                    ' One assignment gets the full amount. Otherwise an amount of 10 over 3
                    ' assignments gives "3.33" each, totalling 9.99.
                    If discountAssignments.Count = 1 Then
                        discountAssignments.First.Amount = p.DoubleValue
                    Else
                        For Each d In discountAssignments
                            d.Amount = FormatNumber(p.DoubleValue / discountAssignments.Count, 2)
                        Next
                    End If
                Next
                ' All assignment changes are written in this single save, so a throw earlier in
                ' the step leaves every assignment amount at 0.
                Await db.SaveChangesAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
