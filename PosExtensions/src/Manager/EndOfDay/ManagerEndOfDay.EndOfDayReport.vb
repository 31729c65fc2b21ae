' Builds an end-of-day summary by awaiting a series of per-figure queries and collecting their
' results in one EndOfDayInfo, then derives a grand total from those figures. The weather,
' temperature and notes confirmation flags all start hidden. Any exception from any query is
' logged, and the whole result becomes Nothing.
Imports LormeTia
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    ''' <summary>
    ''' The params flags decide whether scheduled orders are counted, whether VAT mode is on and
    ''' whether gratuities go into refund, void and open-order totals; callers must handle a Nothing
    ''' result.
    ''' </summary>
    Public Shared Async Function EndOfDay(params As CreateEndOfDayReportParamsDTO) As Task(Of EndOfDayInfo)
        Try

            ' Each Await finishes before the next starts, so the queries run one after another in
            ' the order listed, ending with the report itself.
            Dim eodInfo As New EndOfDayInfo With
            {
                .OrdersCount = Await EndOfDayAllOrdersCount(params.EndOfDayIncludeScheduledOrders),
                .WeatherVisible = False,
                .WeatherConfirmationVisible = False,
                .TemperatureConfirmationVisible = False,
                .NotesConfirmationVisible = False,
                .DrawerResetRequiredInfo = Await EndOfDayDrawerResetRequired(),
                .OrdersSettledCount = Await EndOfDaySettledOrdersCount(),
                .TransactionCount = Await EndOfDayTransactionsCount(),
                .OrdersSubtotal = Await EndOfDaySubtotal(params.EndOfDayIncludeScheduledOrders),
                .OrdersTax = Await EndOfDayTax(params.EndOfDayIncludeScheduledOrders),
                .DiscountsTotal = Await EndOfDayFixedDiscounts(params.EndOfDayIncludeScheduledOrders),
                .DeliveryChargesTotal = Await EndOfDayDeliveryCharges(params.EndOfDayIncludeScheduledOrders),
                .GratuitiesTotal = Await EndOfDayGratuities(params.EndOfDayIncludeScheduledOrders),
                .SurchargesTotal = Await EndOfDaySurcharges(params.EndOfDayIncludeScheduledOrders),
                .RefundsCount = Await EndOfDayRefundsCount(),
                .RefundsTotal = Await EndOfDayRefundsTotal(params.VatTax, params.ReportsIncludeGratuities),
                .VoidsCount = Await EndOfDayVoidsCount(),
                .VoidsTotal = Await EndOfDayVoidsTotal(params.VatTax, params.ReportsIncludeGratuities),
                .OpenOrdersCount = Await EndOfDayOpenTicketsCount(),
                .OpenOrdersTotal = Await EndOfDayOpenTicketsTotal(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities),
                .CashPaidOut = Await EndOfDayCashPaidOut(),
                .OpenPreAuthCount = Await EndOfDayPreAuthCount(),
                .LastEndOfDay = Await LastEndOfDay(),
                .EndOfDayReport = Await CreateEndOfDayReport(params)
            }

            ' Example: subtotal 100, discounts 10, delivery 5, gratuities 8, surcharges 2, cash
            ' paid out 20 and tax 7 give 92 without VatTax, or 85 with it, because the tax is then
            ' left out; refunds, voids and open orders are not part of this sum.
            eodInfo.GrandTotal = eodInfo.OrdersSubtotal - eodInfo.DiscountsTotal + eodInfo.DeliveryChargesTotal + eodInfo.GratuitiesTotal + eodInfo.SurchargesTotal - eodInfo.CashPaidOut + If(Not params.VatTax, eodInfo.OrdersTax, 0)
            Return eodInfo

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failure in any single query gives no partial report.
            Return Nothing
        End Try
    End Function
End Class
End Namespace
