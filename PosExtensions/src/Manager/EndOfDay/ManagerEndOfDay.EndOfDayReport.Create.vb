' Builds the end-of-day report as one string: a translated header followed by optional sections,
' in a fixed order. Each section is added only when its named boolean setting is on. The one
' exception is call-center mode, which adds a sales-by-store section without checking a setting.
' The parameters object carries the VAT, scheduled-order and gratuity flags, which are passed to
' the sections whose signatures take them. Any exception is logged, and the caller gets an empty
' string instead of a partial report.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Collections.Concurrent
Imports PosExtensions.Entities
Imports Newtonsoft.Json

Namespace Manager.EndOfDay
    Partial Public Class ManagerEndOfDay
#Region " End of Day Report "

        ''' <summary>
        ''' Each section is awaited before the next one starts, so the sections appear in the output
        ''' in exactly the order of the checks below.
        ''' </summary>
        Public Shared Async Function CreateEndOfDayReport(params As CreateEndOfDayReportParamsDTO) As Task(Of String)
            Try
                Dim HeaderText = params.HeaderText
                Dim retVal As String
                ' The header always ends with vbCr, so a successful run never returns an empty
                ' string, even when every section is switched off. An empty result therefore means
                ' the Catch branch ran.
                retVal = MiniReportHeader(HeaderText, Await PosExtensions._translations.TranStr(eScreenID.EndofDay, "END OF DAY REPORT"), "") + vbCr
                ' This clears only the local copy. params.HeaderText keeps its value.
                HeaderText = Nothing

                ' Call-center mode is tested first, so sales by store always comes directly after
                ' the header when it is included.
                If StartupParameters.IsCallCenter Then
                    retVal &= Await RptEndOfDaySalesByStore(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities)
                End If
                ' Settings are read again on every call, so a changed setting affects the next
                ' report without any other step.
                If Await MiscUtilities.GetBool("EndOfDayTransactionsSummary") Then
                    retVal &= Await TransactionsReport()
                End If
                If Await MiscUtilities.GetBool("EndOfDayTaxCollected") Then
                    retVal &= Await TaxCollectedReport(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities)
                End If
                If Await MiscUtilities.GetBool("EndOfDayOrderTypeSummary") Then
                    retVal &= Await SalesByOrderTypeReport(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities)
                End If
                If Await MiscUtilities.GetBool("EndOfDaySubtotalByItemTypeSummary") Then
                    retVal &= Await SalesByItemTypeReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayRevenueCenterSummary") Then
                    retVal &= Await SalesByRevenueCenterReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayRevenueCenterDetails") Then
                    retVal &= Await SalesByRevenueCenterDetailsReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayRemovedItemsSummary") Then
                    retVal &= Await RemovedItemsReport(params.VatTax, params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayServerSalesSummary") Then
                    retVal &= Await SalesByServerReport(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities)
                End If
                If Await MiscUtilities.GetBool("EndOfDayTerminalSalesSummary") Then
                    retVal &= Await SalesByPosStationReport(params.VatTax, params.EndOfDayIncludeScheduledOrders, params.ReportsIncludeGratuities)
                End If
                If Await MiscUtilities.GetBool("EndOfDayDeliveryCharges") Then
                    retVal &= Await DeliveryChargesReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayGratuities") Then
                    retVal &= Await GratuitiesReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDaySurcharges") Then
                    retVal &= Await SurchargesReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayCashPaidOutSummary") Then
                    retVal &= Await CashPaidOutReport
                End If
                ' One setting turns on three sections: order discounts, pre-tax item discounts and
                ' line-item discounts.
                If Await MiscUtilities.GetBool("EndOfDayDiscountsSummary") Then
                    retVal &= Await OrderDiscountsReport(params.EndOfDayIncludeScheduledOrders)
                    retVal &= Await ItemDiscountsPreTaxReport(params.EndOfDayIncludeScheduledOrders)
                    retVal &= Await ItemDiscountsLineItemReport(params.EndOfDayIncludeScheduledOrders)
                End If
                ' The detail sections are controlled separately from the discount summary, so
                ' details can be printed without the totals, or the other way round.
                If Await MiscUtilities.GetBool("EndOfDayDiscountDetails") Then
                    retVal &= Await ItemDiscountsPreTaxDetailsReport(params.EndOfDayIncludeScheduledOrders)
                    retVal &= Await ItemDiscountsLineItemDetailsReport(params.EndOfDayIncludeScheduledOrders)
                End If
                If Await MiscUtilities.GetBool("EndOfDayCompsSummary") Then
                    retVal &= Await ItemCompsReport(params.EndOfDayIncludeScheduledOrders)
                End If
                ' Comparing with True here behaves the same as the plain boolean checks around it.
                If Await MiscUtilities.GetBool("EndOfDayListScheduledOrders") = True Then
                    retVal &= Await ScheduledOrdersReport(params.VatTax)
                End If
                If Await MiscUtilities.GetBool("EndOfDayListVoidedOrders") Then
                    retVal &= Await VoidedOrdersSummaryReport(params.VatTax)
                End If
                If Await MiscUtilities.GetBool("EndOfDayListVoidedOrderDetails") Then
                    retVal &= Await VoidedOrdersDetailsReport(params.VatTax)
                End If
                ' The order number range is checked last, so when it is enabled it always closes
                ' the report.
                If Await MiscUtilities.GetBool("ShowOrderNumberRange") Then
                    retVal &= Await OrderNumberRange
                End If

                Return retVal
            Catch ex As Exception
                ' Text already added to retVal is thrown away. The only record of the failure is
                ' the error log.
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

#End Region

    End Class
End Namespace
