' Gives StartOrder a positional overload that packs its arguments into a StartOrderArgs, with an
' empty loyalty card track and False as the second argument, and hands off to the args-based
' overload. Once that finishes, it sends a message so the discounts list scrolls back into view.
Imports WelsanexLogging
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel

        Public Async Function StartOrder(orderTypeId As Integer, orderId As Integer, customerDetailsId As Integer, deliveryZoneId As Integer, seatingChartId As Integer, guestCount As Integer, isReorder As Boolean, taxExemptCustomer As Boolean, loyaltyCardId As Integer, storeId As String) As Task
        Try
            Await StartOrder(New StartOrderArgs With {.OrderTypeId = orderTypeId, .OrderId = orderId, .CustomerDetailsId = customerDetailsId,
                         .DeliveryZoneId = deliveryZoneId, .SeatingChartID = seatingChartId, .GuestCount = guestCount, .IsReorder = isReorder,
                         .TaxExemptCustomer = taxExemptCustomer, .LoyaltyCardId = loyaltyCardId, .LoyaltyCardTrack = "", .StoreId = storeId}, False)
            ' Temporarily force the scrollviewer back to the far left. 07-31-17
            WeakReferenceMessenger.Default.Send(New StandardMessages.DiscountsScrollIntoViewMessage())

        Catch ex As Exception
            ' Failures from either step are logged and not rethrown, so the caller cannot tell
            ' that the start failed.
            WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
