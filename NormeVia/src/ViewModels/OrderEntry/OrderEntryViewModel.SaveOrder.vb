' Builds a discount log for the order last submitted, one entry per discount in
' DiscountsCurrentList, and sends all entries to the data service in one request. OrderItemsCount
' gives the quantity sum that one discount id uses in place of its own item count.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Sub SaveDiscounts()
        Try
            Dim discountLogList = New List(Of DiscountsLog)

            For Each d In DiscountsCurrentList

                Dim disc As New DiscountsLog() With {
                    .DiscountId = d.DiscountId,
                    .TaxRateId = d.CurrentDiscountItemTaxRateId,
                    .TicketId = LastOrderIdSubmitted
                }
                ' VatAmount is used only when VatTax and deductFixedDiscountFromVatTotal are both
                ' true; in every other case the entry carries CurrentDiscountAmount.
                disc.TotalAmount = If(VatTax AndAlso deductFixedDiscountFromVatTotal, d.VatAmount, d.CurrentDiscountAmount)
                ' For discount id 88888 the count is the quantity sum over the whole order, and
                ' CInt rounds it to the nearest even whole number (2.5 becomes 2, 3.5 becomes 4).
                disc.TotalItems = If(d.DiscountId = 88888, CInt(OrderItemsCount()), d.CurrentDiscountItemCount)
                disc.UserId = d.UserId

                ' Entries with a zero or negative amount or item count are dropped. The request is
                ' still sent if none are left.
                If disc.TotalAmount > 0 AndAlso disc.TotalItems > 0 Then
                    discountLogList.Add(disc)
                End If
            Next

            Dim request As SaveDiscountsDTO = New SaveDiscountsDTO() With {
                .OrderId = LastOrderIdSubmitted,
                .Discounts = discountLogList
            }
            ' The list is replaced only after this call returns. If anything before this point
            ' throws, the catch logs the error and DiscountsCurrentList keeps its discounts.
            Dataservice.HttpClient.SaveDiscounts(request)

            'empty the global variable
            DiscountsCurrentList = New ObservableCollection(Of Discount)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Function OrderItemsCount() As Double
        Try
            Dim count = 0.0
            For Each g In GuestCheckList
                ' because of combo/modified items
                For Each details In g.OrderItems
                    count += details.Qty
                Next
            Next

            Return count
        Catch exc As Exception
            ErrorLog.WriteErrorLog(exc)
            ' On failure the count falls back to 1.0, so a discount that uses this count still
            ' gets a positive item total and is not filtered out.
            Return 1.0
        End Try
    End Function

End Class
End Namespace
