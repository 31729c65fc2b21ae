' Recomputes pre-tax discounts on the order's line items. CalculateDiscountsPreTax first wipes the
' pre-tax discount amount and name on every item of every guest check. It then sends each
' qualifying discount that passes validation down one of two paths. Menu-assignment discounts go
' through their DiscountAssignments to DiscountFindOnOrderPreTax, and the rest are spread as a
' percentage onto every line item. Each method logs any exception under its own name and does not
' rethrow.
Imports LormeTia
Imports NormeVia.HttpClientAPI
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Discounts New"
    ''' <summary>
    ''' Resets only the amount and name; the other PreTaxDiscount fields keep their last values
    ''' until a discount writes them again.
    ''' </summary>
    Private Sub ClearOrderItemDiscounts()
        Try
            For Each gc As GuestCheck In GuestCheckList
                For Each od As TicketDetail In gc.OrderItems
                    od.PreTaxDiscountAmount = 0
                    od.PreTaxDiscountName = ""
                Next
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ClearOrderItemDiscounts")
        End Try

    End Sub
    Private Sub CalculateDiscountsPreTax()
        Try
            ' Clearing first keeps discounts that no longer qualify from leaving stale amounts on
            ' items.
            ClearOrderItemDiscounts()

            For Each dsc In DiscountsCurrentList.Where(Function(x) x.DiscountId <> 99999).Where(Function(x) x.MenuItemAssignment.Value Or x.Calculation.Value = 1).Where(Function(x) x.PreTax.GetValueOrDefault)
                dsc.CurrentDiscountItemCount = 0
                If DiscountValidateSelectedPreTax(dsc.DiscountId, True) Then
                    If dsc.MenuItemAssignment Then
                        DiscountMenuAssignmentPreTax(dsc.CurrentDiscountGuid)
                    Else
                        ConvertPercentageDiscountToLineItemPreTax(dsc)
                    End If
                End If

            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CalculateDiscountsPreTax")
        End Try
    End Sub
    Private Sub ConvertPercentageDiscountToLineItemPreTax(discount As Discount)
        Try
            For Each gc As GuestCheck In GuestCheckList
                For Each od As TicketDetail In gc.OrderItems
                    ' Amount is a percentage of the item's selected total price: 10 on a 25.00
                    ' item gives 10 * 0.01 * 25 = 2.5. Every item of every check is overwritten,
                    ' so when several such discounts qualify, the last one processed wins.
                    Dim amount As Double = discount.Amount.Value * 0.01 * GetSelectedOrderItemTotalPrice(True, od.OrderItemGuid)
                    od.PreTaxDiscountAmount = amount

                    ' Id 88888 takes a label built from its amount, such as "10% " followed by
                    ' manualDiscountText; other ids take their name from Dataservice.Discounts.
                    od.PreTaxDiscountName = If(Not discount.DiscountId = 88888, (From x In Dataservice.Discounts Where x.DiscountId = discount.DiscountId Select x.DiscountName).FirstOrDefault, discount.Amount & "% " & manualDiscountText)

                    od.PreTaxDiscountCalculation = discount.Calculation.Value
                    od.PreTaxDiscountUserId = CurrentUser.UserId
                    od.PreTaxDiscountId = discount.DiscountId
                    od.PreTaxDiscountCount = 1
                    od.PreTaxDiscountType = discount.Calculation.Value
                Next
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ConvertPercentageDiscountToLineItemPreTax")
        End Try
    End Sub
    Private Sub DiscountMenuAssignmentPreTax(currentDiscountGuid As String)
        Try
            Dim dsc As Discount = (From x In DiscountsCurrentList Where x.CurrentDiscountGuid = currentDiscountGuid).FirstOrDefault()

            Dim discountAssignments = From x In Dataservice.DiscountAssignments Where x.DiscountId = dsc.DiscountId

            ' The query is deferred, so Count runs it here and the loop runs it again.
            If discountAssignments IsNot Nothing AndAlso discountAssignments.Count > 0 Then
                For Each va As DiscountAssignment In discountAssignments
                    DiscountFindOnOrderPreTax(currentDiscountGuid, va)
                Next
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DiscountMenuAssignmentPreTax")
        End Try
    End Sub

#End Region
End Class
End Namespace
