' Resets the order-entry screen to a neutral state. HideAllPrompts sets a long list of prompt,
' overlay and panel visibility flags to False, and ResetOrderItemFields clears the text entered
' for a price change or a line-item discount. Both methods write any exception to the error log
' instead of passing it to the caller.
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel

    ''' <summary>
    ''' Only turns flags off and never turns one on, so a caller that wants a single prompt on
    ''' screen can call this first and then set that prompt's flag to True.
    ''' </summary>
    Private Sub HideAllPrompts()
        Try
            SettleOrderVisible = False
            SettleOrderCashBankVisible = False
            SettleOrderManualCreditVisible = False
            TabletSettingsVisible = False
            MiscVisible = False
            SearchVisible = False
            LineItemDiscountVisible = False
            TabletSettingsVisible = False
            SettleOrderConfirmationVisible = False
            CompOrderConfirmationVisible = False
            OrderTypesVisible = False
            ReturnToInventoryVisible = False
            BarRecipiesVisible = False
            DiscountSelectedErrorVisible = False
            SplitMethodVisible = False
            SplitByGuestVisible = False
            SplitByItemVisible = False
            SplitEvenVisible = False
            GuestCountChangeVisible = False
            NewBarTabVisible = False
            LogoutVisible = False
            TransferVisible = False
            DiscountsVisible = False
            RetailVisible = False
            PriceChangeVisible = False
            QuantityVisible = False
            RemovedItemReasonsVisible = False
            StopTimerConfirmationVisible = False
            BarModifiersZoomVisible = False
            ModifiersVisible = False
            CancelOrderVisible = False
            VerifyRetailInventoryVisible = False
            CombineOrderVisible = False
            GuestCountChangeErrorVisible = False
            RegularMenuVisible = False
            BarMenuVisible = False
            OrderInfoVisible = False
            GratuityVisible = False
            BarTabOverLimitVisible = False
            LoyaltyCardVisible = False
            RefundConfirmationVisible = False
            TimeBasedOrderItemsErrorVisible = False
            ScaleVisible = False
            GenericErrorVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each field is cleared to an empty string rather than Nothing, so bound entry boxes start
    ''' blank the next time an order item is edited.
    ''' </summary>
    Private Sub ResetOrderItemFields()
        Try
            PriceChangeText = String.Empty
            ChangeQuantityLineItemDiscountAmountFixed = String.Empty
            ChangeQuantityLineItemDiscountAmountPercent = String.Empty

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
End Namespace
