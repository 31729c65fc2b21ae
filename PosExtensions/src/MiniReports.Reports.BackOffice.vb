' Picks one back-office mini report by its type and builds it for a date range. The start and end
' date strings are turned into business-day bounds in two forms: local Date values, and text
' wrapped in DatabaseRoutines.DateChar for use in query strings. Both forms, the VAT and manager
' flags and the header text go to the report function that matches the type. Unknown types and any
' exception give Nothing; exceptions are logged first.
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports LormeTia.Enums

Partial Public Class MiniReports


    ''' <summary>
    ''' Awaits the chosen report function and returns its MiniReportInfo. The three include flags
    ''' reach only the voids, refunds and sales-by-hour, station, order type and server reports.
    ''' Every other report ignores them.
    ''' </summary>
    Public Shared Async Function MiniReportBackOffice(
        ByVal reportId As LormeTia.Enums.eMiniReportType,
        ByVal startDate As String,
        ByVal endDate As String,
        ByVal businessDateStartTime As Date,
        ByVal vatTax As Boolean,
        ByVal managerReport As Boolean,
        ByVal miniReportHeaderText As MiniReportHeaderText,
        ByVal includeGratuities As Boolean,
        ByVal includeDeliveryCharges As Boolean,
        ByVal includeSurcharges As Boolean
    ) As Task(Of MiniReportInfo)

        ' Everything below runs inside this Try, including date parsing. A startDate or endDate
        ' string that Convert.ToDateTime cannot read raises an exception, and the caller gets
        ' Nothing instead of an error.
        Try

            ' sd and ed are the local Date bounds of the range, adjusted by businessDateStartTime.
            ' The start is built from the parsed startDate, while the end helper is given the raw
            ' endDate string.
            Dim sd = PosExtensions.Utilities.DateTimeHelpers.CalculateStartTimeLocal(Convert.ToDateTime(startDate), businessDateStartTime)
            Dim ed = PosExtensions.Utilities.DateTimeHelpers.CalculateEndTimeLocal(endDate, businessDateStartTime)

            ' The text bounds come from the CalculateStartTime and CalculateEndTime helpers rather
            ' than the local ones. Each result is wrapped in DateChar on both sides so it can be
            ' placed straight into query text.
            Dim sdChar = DatabaseRoutines.DateChar() & PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(Convert.ToDateTime(startDate), businessDateStartTime) & DatabaseRoutines.DateChar()
            Dim edChar = DatabaseRoutines.DateChar() & PosExtensions.Utilities.DateTimeHelpers.CalculateEndTime(Convert.ToDateTime(endDate), businessDateStartTime) & DatabaseRoutines.DateChar()

            ' The case order has no effect: each type matches exactly one branch, and its result
            ' is returned directly.
            Select Case reportId
                Case Enums.eMiniReportType.BarSalesReport
                    Return Await BarSalesReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.TimeSheetReport
                    Return Await TimeSheetReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.ItemSalesReport
                    Return Await ItemSalesReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.CreditCardDetailReport
                    Return Await CreditCardDetailReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.CreditCardGratuitiesReport
                    Return Await CreditCardGratuitiesReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.NonCashGratuitiesReport
                    Return Await NonCashGratuitiesReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.NonCashGratuitiesDetailReport
                    Return Await NonCashGratuitiesDetailReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                ' PLUList and PLUListWithPrice share one function. The leading Boolean is False
                ' here and True in the next case, so that flag alone tells the two apart.
                Case Enums.eMiniReportType.PLUList
                    Return Await PLUList(False, managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.PLUListWithPrice
                    Return Await PLUList(True, managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.MandatoryGratuities
                    Return Await MandatoryGratuities(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.InventoryLowStock
                    Return Await InventoryLowStock(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.CompsByItemType
                    Return Await CompsByItemType(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.LineItemDiscounts
                    Return Await LineItemDiscounts(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.PriceChanges
                    Return Await PriceChanges(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.SalesByRevenueCenter
                    Return Await SalesByRevenueCenter(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                ' Starting here, six report types also pass includeGratuities,
                ' includeDeliveryCharges and includeSurcharges, so these amounts can be counted in
                ' or left out of their totals.
                Case Enums.eMiniReportType.VoidsReport
                    Return Await VoidsReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case eMiniReportType.RefundsReport
                    Return Await RefundsReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case Enums.eMiniReportType.SalesByHour
                    Return Await SalesByHour(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case Enums.eMiniReportType.SalesByPosStation
                    Return Await SalesByPosStation(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case Enums.eMiniReportType.SalesByOrderType
                    Return Await SalesByOrderType(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case Enums.eMiniReportType.SalesByServer
                    Return Await SalesByServer(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText, includeGratuities, includeDeliveryCharges, includeSurcharges)

                Case Enums.eMiniReportType.SalesByItemType
                    Return Await SalesByItemType(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                Case Enums.eMiniReportType.RunInventory
                    Return Await RunInventory(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                ' The shrinkage report is the only range-based call here that gets no vatTax
                ' argument.
                Case Enums.eMiniReportType.InventoryShrinkage
                    Return Await InventoryShrinkage(managerReport, sdChar, edChar, sd, ed, miniReportHeaderText)

                Case Enums.eMiniReportType.PreAuthReport
                    Return Await PreAuthReport(managerReport, sdChar, edChar, sd, ed, vatTax, miniReportHeaderText)

                ' Transaction details use only the local bounds. The text bounds, flags and header
                ' are not passed.
                Case Enums.eMiniReportType.TransactionDetails
                    Return Await TransactionDetails(sd, ed)

                ' The permission overrides log receives managerReport and the local bounds, but no
                ' text bounds or header.
                Case eMiniReportType.PermissionOverridesLog
                    Return Await PermissionOverridesLog(managerReport, sd, ed)

                ' A report type with no matching case returns Nothing, the same result as a caught
                ' exception. A caller therefore cannot tell an unsupported type from a failure.
                Case Else
                    ' Report or Procedure does not exist
                    Return Nothing

            End Select
        Catch ex As Exception
            ' The exception is written to the error log and then swallowed. Callers must be ready
            ' for a Nothing result.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
