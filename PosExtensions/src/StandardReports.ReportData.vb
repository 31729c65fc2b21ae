' Maps a report name to the function that builds its data, and runs the supplied SQL text to fill
' that data. ReportRecordSource is the single entry point: it matches the name against fixed
' strings and passes the same sql to the matching builder, except for Inventory Daily Totals,
' which uses the two date arguments instead. AccountInvoiceReport opens its own connection,
' executes the SQL and copies each row into a typed item list. Both layers log any exception and
' return Nothing, and the dispatcher also returns Nothing for an unrecognised name, so a caller
' sees the same result for a failure and for an unknown report.
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class StandardReports

#Region "Properties"
#End Region

#Region "Execute Reports, Get Data"

#Region "All Reports - Central Repository for All Report Data"

    ''' <summary>
    ''' Returns a Dataset, DataView, or Collection as the Report.RecordSource, depending on the report.
    ''' Used when Report Creation.RecordSource is added to prevent excessive code behind, as all reports source ultimately from this function.
    ''' </summary>
    Public Shared Function ReportRecordSource(reportName As String, sql As String,
                Optional queryDate As Date = #1/1/2015#, Optional businessDayStartTime As Date = #1/1/2015#) _
                                                As Object

        Try

            ' Each report name selects one builder, and the sql string is passed through
            ' unchanged, so it must already return the columns that builder reads.
            Select Case reportName

#Region "Order Item Reports"
                ' AccountInvoiceReport is Async, so the object returned here is its Task, not the
                ' list, and the caller has to await it or read its Result to get the rows.
                Case "Account Invoice"
                    Return AccountInvoiceReport(sql)
                Case "Transactions Summary"
                    Return TransactionsSummaryReport(sql)
                Case "Transactions Detail Report"
                    Return TransactionsDetailReport(sql)
                Case "Transactions Voids"
                    Return TransactionsVoidsReport(sql)
                Case "Transactions (Large Amount)"
                    Return TransactionsLargeAmountReport(sql)
                Case "Transactions By Order Type"
                    Return TransactionsByOrderTypeReport(sql)
                Case "Employee Actions Log"
                    Return EmployeeActionsLogReport(sql)
                Case "Employees Summary"
                    Return EmployeesSummaryReport(sql)

                Case "Removed Items By User"
                    Return RemovedItemsByUserReport(sql)
                Case "Removed Items By Order Type"
                    Return RemovedItemsByOrderTypeReport(sql)

#End Region

#Region "Credit Card Reports"
                Case "Credit Card Transactions By Server"
                    Return CreditCardTransactionsByServerReport(sql)
                Case "Credit Card Transactions By Order ID"
                    Return CreditCardTransactionsByOrderIdReport(sql)
                Case "Credit Card Voids By Order ID"
                    Return CreditCardVoidsByOrderIdReport(sql)
                Case "Credit Card Transactions Summary"
                    Return CreditCardTransactionsSummaryReport(sql)
#End Region

#Region "Host Account Reports"
                Case "House Account Summary"
                    Return HouseAccountSummaryReport(sql)
                Case "House Account Summary (Balance Due)"
                    Return HouseAccountSummaryBalanceDueReport(sql)
                Case "House Account Transactions"
                    Return HouseAccountTransactionsReport(sql)
#End Region

#Region "Gift Card Reports"
                Case "Gift Card Summary (All)"
                    Return GiftCardSummaryAllReport(sql)
                Case "Gift Card Summary (Active)"
                    Return GiftCardSummaryActiveReport(sql)
                Case "Gift Card Transactions"
                    Return GiftCardTransactionsReport(sql)
                Case "Gift Card Transactions (Voids)"
                    Return GiftCardTransactionsVoidsReport(sql)
#End Region

#Region "Retail Item Reports"
                Case "PLU List"
                    Return PluListReport(sql)
                Case "Retail Items Summary"
                    Return RetailItemsSummaryReport(sql)
#End Region

#Region "Inventory"
                Case "Inventory Physical Count"
                    Return InventoryPhysicalCountReport(sql)
#End Region

#Region "Discount Reports"
                Case "Discount Definitions"
                    Return DiscountDefinitionsReport(sql)

                Case "Discount Details"
                    Return DiscountDetailsReport(sql)

                Case "One-Time Discounts"
                    Return OneTimeDiscountsReport(sql)

                Case "Discount Summary"
                    Return DiscountSummaryReport(sql)

                ' Three report names share one builder, which receives nothing but sql, so any
                ' difference in grouping or ordering between them has to come from the query text.
                Case "Order Item Discounts By Order Item", "Order Item Discounts By Server", "Order Item Discounts By Discount"
                    Return OrderItemDiscountsReport(sql)
#End Region

                Case "Voids"
                    Return VoidsReport(sql)
                Case "Non Cash Gratuities"
                    Return NonCashGratuitiesReport(sql)

#Region "Employee"
                Case "Employee Hours"
                    Return EmployeeHoursReport(sql)
#End Region

#Region "Sales and Reconciliation"

                Case "Tax Collected By Month"
                    Return TaxCollectedByMonthReport(sql)
                Case "Tax Collected By Calendar Week"
                    Return TaxCollectedByCalendarWeekReport(sql)

                Case "Tax Collected By Business Day"
                    Return TaxCollectedByBusinessDayReport(sql)

                ' The only case that ignores sql and uses queryDate and businessDayStartTime
                ' instead. Every other case leaves these optional dates unused, so their
                ' #1/1/2015# defaults matter only here.
                Case "Inventory Daily Totals"
                    Return PosExtensions.InventoryModule.InventoryHelpers.InventoryCountReportDataT(
                                             queryDate, businessDayStartTime, False)

                Case "Inventory Items Summary"
                    Return InventoryItemsSummaryReport(sql)

                Case "Inventory Usage Summary"
                    Return InventoryUsageSummaryReport(sql)
                Case "Inventory Usage By Supplier"
                    Return InventoryUsageBySupplierReport(sql)
                Case "Inventory Usage By Category"
                    Return InventoryUsageByCategoryReport(sql)
                Case "Inventory Usage By Weekday"
                    Return InventoryUsageByWeekdayReport(sql)

                Case "Inventory Received By Supplier"
                    Return InventoryReceivedBySupplierReport(sql)

                Case "Inventory Received By Category"
                    Return InventoryReceivedByCategoryReport(sql)
#End Region

                ' Payouts By Recipient reuses the by-date builder, so the recipient grouping can
                ' only come from the sql passed in.
                Case "Payouts By Date", "Payouts By Recipient"
                    Return PayoutsByDateReport(sql)

                Case "Bar Item Sales"
                    Return BarItemSalesReport(sql)
                Case "Bar Modifier Sales"
                    Return BarModifierSalesReport(sql)
                Case "Regular and Retail Item Sales"
                    Return RegularAndRetailItemSalesReport(sql)
                Case "Regular Modifier Sales"
                    Return RegularModifierSalesReport(sql)
                Case "Retail Sales By Category"
                    Return RetailSalesByCategoryReport(sql)

                Case "Sales By Hour"
                    Return SalesByHourReport(sql)
                Case "Sales By Item Type"
                    Return SalesByItemTypeReport(sql)
                Case "Sales By Order Type"
                    Return SalesByOrderTypeReport(sql)
                Case "Sales By Pos Station"
                    Return SalesByPosStationReport(sql)

                Case "SalesSubreport"
                    Return SalesSubreport(sql)

#Region "Deliveries"
                Case "Deliveries"
                    Return DeliveriesReport(sql)
#End Region

                ' An unrecognised or misspelled name returns Nothing without writing anything to
                ' the error log, unlike the failure path below.
                Case Else
                    Return Nothing

            End Select

        Catch ex As Exception

            ' Only exceptions thrown while dispatching land here. Exceptions raised inside an
            ' Async builder are captured in its returned Task instead of being thrown here.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

#End Region


#End Region

#Region "Order Item Reports"
    ''' <summary>
    ''' Runs the given SQL and turns each row into an AccountInvoiceReportInfo. The query must
    ''' return SaleAmount, DepositAmount, TimeDateStamp and TicketId columns, because a missing name
    ''' makes reader(...) throw and the method falls to the catch, giving a Task whose result is
    ''' Nothing.
    ''' </summary>
    Public Shared Async Function AccountInvoiceReport(sql As String) As Task(Of IEnumerable(Of LormeTia.AccountInvoiceReportInfo))

        Try

            Dim itemList As New List(Of LormeTia.AccountInvoiceReportInfo)
            Dim reader As SqlDataReader

            Using sqlcon As New SqlConnection(ConnectionString.ConnString)

                ' Opening is synchronous, so the calling thread waits here for the connection;
                ' only the command execution and the row reads are awaited.
                sqlcon.Open()

                Dim sqlcom As New SqlCommand(sql, sqlcon)
                reader = Await sqlcom.ExecuteReaderAsync()

                While Await reader.ReadAsync

                    Dim ri As New LormeTia.AccountInvoiceReportInfo
                    ' Each column goes through a DbHelpers call with an explicit fallback value,
                    ' which is 0 for both amounts and for TicketId.
                    ri.SaleAmount = DbHelpers.DoubleOrDefault(reader("SaleAmount"), 0)
                    ri.DepositAmount = DbHelpers.DoubleOrDefault(reader("DepositAmount"), 0)
                    ' The fallback here is Now, evaluated as each row is read. Any row that takes
                    ' the fallback therefore gets the current time, which can differ slightly from
                    ' row to row and looks like a real stamp.
                    ri.TimeDateStamp = DbHelpers.DateOrDefault(reader("TimeDateStamp"), Now)
                    ri.TicketId = DbHelpers.IntOrDefault(reader("TicketId"), 0)

                    itemList.Add(ri)

                End While

                ' These explicit closes run only after every row has been read. If an exception
                ' occurs first, the Using block still disposes the connection on the way to the
                ' catch.
                sqlcom.Dispose()
                reader.Close()
                sqlcon.Close()

            End Using

            ' Returned after the Using block has closed the connection. An empty result set gives
            ' an empty list, not Nothing, which is reserved for failures.
            Return itemList

        Catch ex As Exception

            ' The failure is logged and Nothing becomes the Task's result, so a caller awaiting
            ' this method gets Nothing instead of an exception.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

#End Region

End Class
