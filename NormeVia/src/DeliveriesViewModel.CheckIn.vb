Imports LormeTia
Imports HttpClientAPI
Imports SettingsHelpers

Partial Public Class DeliveriesViewModel
    Inherits ViewModels.Base.BaseViewModel

    Private Async Function CheckInButtonSettleCash(orderId As Integer) As Task
        Try
            Dim regDouble = Await GetNumericSetting("CashPaymentDiscount")

            ' The discount read from the CashPaymentDiscount setting is sent with the selected
            ' driver, the auto-settle flags and VAT.
            Await HttpClient.CheckInAndSettleDeliveryCash(orderId, SelectedDriverID, AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, VatTax, regDouble)

            'Local status bit for call center.  Call center will use this to sort orders awaiting pickup.
            Call SetCallCenterOrderStatus(orderId)

            Await GetOpenDeliveries()
            Await GetActiveDriverDeliveries()
            Await GetDrivers()
        Catch ex As Exception
            ' Errors are logged and swallowed; if the server call throws, the lists are not
            ' refreshed and the caller sees no failure.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function CheckInButtonCheckInOnly(orderId As Integer) As Task
        Try
            Await HttpClient.CheckInDelivery(orderId)

            'Local status bit for call center.  Call center will use this to sort orders awaiting pickup.
            Call SetCallCenterOrderStatus(orderId)

            Await GetOpenDeliveries()
            Await GetActiveDriverDeliveries()
            Await GetDrivers()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function UndoCheckIn(orderId As Integer) As Task
        Try
            ' Undo leaves the local call-center status untouched, unlike both check-in paths.
            Await HttpClient.UndoCheckInDelivery(orderId)
            Await GetOpenDeliveries()
            Await GetActiveDriverDeliveries()
            Await GetDrivers()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
