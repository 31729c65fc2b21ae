' Builds the SQL text behind each named standard report of the point-of-sale database and returns
' it in a LormeTia.StandardReportInfo. StandardReportSql first turns the start and end dates,
' shifted by the business-day start time, into two quoted literals. A single Select Case on the
' report name then builds the matching query by string concatenation and sets which date inputs
' that query reads. When vatTax is True, several cases remove the tax terms from total expressions
' by exact text replacement. After the Select Case, every ', ' literal is rewritten as a Unicode
' literal, and the query and an optional summary query are stored on the result; an exception is
' logged and a new result object is returned in its place.
Imports Microsoft.VisualBasic

Partial Public Class StandardReports
    ''' <summary>
    ''' Returns one StandardReportInfo. Its Sql holds the report query. Its SubReportSql holds a
    ''' second query only for Sales By Hour, Sales By Order Type and Sales By Pos Station. Its two
    ''' date flags record whether the query uses the start and end limits. reportName must equal one
    ''' of the Case labels below to produce a query, and reportTransactionsLargeAmount is read only
    ''' by the large-amount transactions report.
    ''' </summary>
    Public Function StandardReportSql( reportName As String, startDate As Date, endDate As Date, businessDayStartTime As Date, vatTax As Boolean, reportTransactionsLargeAmount As Double) As LormeTia.StandardReportInfo

        Try
            'return empty strings if errors occure.
            Dim t1, t2, sql, subSql As String
            ' Because both strings start empty, a report name that matches no Case falls straight
            ' through, and the method returns an object whose Sql and SubReportSql are empty while
            ' both date flags are still True.
            sql = String.Empty
            subSql = String.Empty

            ' The result object is created before the Select Case because several cases change its
            ' date flags while they build the query. Sql and SubReportSql are filled in only after
            ' the case has finished.
            Dim si As New LormeTia.StandardReportInfo

            ' Both limits come from the date helpers, which receive the business-day start time
            ' along with the chosen date. The & operator turns each result into text, and the
            ' surrounding single quotes make it an SQL literal, so every dated query ends with a
            ' clause of the form BETWEEN 'start' AND 'end'. Both limits are computed even for
            ' reports that never use them.
            t1 = "'" & Utilities.DateTimeHelpers.CalculateStartTime(startDate, businessDayStartTime) & "'"
            t2 = "'" & Utilities.DateTimeHelpers.CalculateEndTime(endDate, businessDayStartTime) & "'"
            ' Both flags default to True. Each case that sets them both to False builds a query
            ' that contains neither t1 nor t2, and the inventory daily totals case turns off only
            ' the end flag.
            si.StartDateEnabled = True
            si.EndDateEnabled = True


            ' Each Case builds one complete statement in sql. Only the three Sales By cases near
            ' the end also fill subSql, and only cases that test vatTax change their text after
            ' building it.
            Select Case reportName
                ' Returns one row per transaction type, with the count, sum, average, minimum and
                ' maximum of non-void amounts in the range. BETWEEN includes both ends, so a
                ' transaction stamped exactly at t2 is counted.
                Case "Transactions Summary"
                    sql = "SELECT TransactionTypes.TransactionType, Count(Transactions.Amount) AS CountOfTxAmount, "
                    sql += "Sum(Transactions.Amount) AS SumOfTxAmount, Avg(Transactions.Amount) AS AvgOfTxAmount, "
                    sql += "Min(Transactions.Amount) AS MinOfTxAmount, "
                    sql += "Max(Transactions.Amount) As MaxOfTxAmount FROM TransactionTypes INNER JOIN "
                    sql += "Transactions ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                    sql += "WHERE Transactions.Void = 0 AND Transactions.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2 & " GROUP BY TransactionTypes.TransactionType; "
                ' This report and the next two share one three-table join and differ only in the
                ' Void test and, for large amounts, an extra threshold. Users joins on
                ' Transactions.UserId, so the name shown belongs to the user recorded on the
                ' transaction, not on the ticket.
                Case "Transactions Detail Report"
                    sql = "SELECT Transactions.*, Users.LastName, Users.FirstName, TransactionTypes.TransactionType "
                    sql += "From Users INNER JOIN (TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = "
                    sql += "Transactions.TransactionTypeId) ON Users.UserId = Transactions.UserId "
                    sql += "WHERE Transactions.Void = 0 AND Transactions.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                ' Void <> 0 selects voided transactions, the exact mirror of the Void = 0 test in
                ' the detail report above.
                Case "Transactions Voids"
                    sql = "SELECT Transactions.*, Users.LastName, Users.FirstName, TransactionTypes.TransactionType "
                    sql += "From Users INNER JOIN (TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = "
                    sql += "Transactions.TransactionTypeId) ON Users.UserId = Transactions.UserId "
                    sql += "WHERE Transactions.Void <> 0 AND Transactions.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                ' The threshold uses >=, so an amount equal to reportTransactionsLargeAmount is
                ' included. InvariantCulture keeps a period as the decimal separator whatever the
                ' current culture, so 250.5 is written as 250.5 and not as 250,5, which SQL would
                ' read as two values.
                Case "Transactions (Large Amount)"
                    sql = "SELECT Transactions.*, Users.LastName, Users.FirstName, TransactionTypes.TransactionType "
                    sql += "From Users INNER JOIN (TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = "
                    sql += "Transactions.TransactionTypeId) ON Users.UserId = Transactions.UserId "
                    sql += "WHERE Transactions.Void = 0 AND Transactions.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2 & " And Transactions.Amount >= " & reportTransactionsLargeAmount.ToString(System.Globalization.CultureInfo.InvariantCulture)

                ' Tickets are joined to their transactions, so a ticket paid with two transactions
                ' of the same type adds 2 to CountOfTicketId and adds its Guests twice to
                ' SumOfGuests. The range is tested on the ticket's time stamp, not the
                ' transaction's, and both the ticket and the transaction must be non-void.
                Case "Transactions By Order Type"
                    sql = "SELECT OrderTypes.OrderType, TransactionTypes.TransactionType, Count(Tickets.TicketId) AS CountOfTicketId, "
                    sql += "Sum(Tickets.Guests) AS SumOfGuests, Sum(Transactions.Amount) AS SumOfAmount FROM (TransactionTypes INNER JOIN "
                    sql += "(Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId) "
                    sql += "INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
                    sql += "WHERE Transactions.Void = 0 AND Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " GROUP BY OrderTypes.OrderType, TransactionTypes.TransactionType;"


                ' Lists the logged employee actions with the user's name and the action
                ' description, oldest first. No void test applies to this log.
                Case "Employee Actions Log"
                    sql = "SELECT Users.UserId, Users.FirstName, Users.MiddleName, Users.LastName, EmployeeActionsLog.PosStationId, EmployeeActionsLog.TimeDateStamp, "
                    sql += "EmployeeActionsLog.TicketId , EmployeeActions.ActionDescription FROM EmployeeActions INNER JOIN (Users INNER JOIN "
                    sql += "EmployeeActionsLog ON Users.UserId = EmployeeActionsLog.UserId) ON EmployeeActions.ActionId = EmployeeActionsLog.ActionId "
                    sql += "Where EmployeeActionsLog.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " Order By EmployeeActionsLog.TimeDateStamp Asc"
                ' Returns every row of Users with no date filter, which is why both flags are set
                ' to False.
                Case "Employees Summary"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "Select * From Users"
                ' A ticket detail counts as removed when RemovedItemReasonId is nonzero. The inner
                ' join to RemovedItemReasons also drops any row whose reason id has no matching
                ' reason row. The user shown comes from Tickets.UserId, the owner of the ticket.
                Case "Removed Items By User"

                    sql = "SELECT Users.UserId, Users.FirstName, Users.LastName, TicketDetails.ItemName,  ItemTypes.ItemTypeDescription, "
                    sql += "TicketDetails.Price , RemovedItemReasons.RemovedItemReason, TicketDetails.TimeDateStamp "
                    sql += "FROM (ItemTypes INNER JOIN ((Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) INNER JOIN "
                    sql += "TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) "
                    sql += "INNER JOIN RemovedItemReasons ON TicketDetails.RemovedItemReasonId = RemovedItemReasons.RemovedItemReasonId "
                    sql += "WHERE TicketDetails.RemovedItemReasonId <> 0 And TicketDetails.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " Order By TicketDetails.TimeDateStamp Asc"
                ' Uses the same removed-item test as the report above, but reaches OrderTypes
                ' through Tickets.OrderTypeId and does not join Users.
                Case "Removed Items By Order Type"
                    sql = "SELECT ItemTypes.ItemTypeDescription, TicketDetails.Price, RemovedItemReasons.RemovedItemReason, "
                    sql += "TicketDetails.TimeDateStamp , TicketDetails.ItemName, OrderTypes.OrderType FROM ((ItemTypes INNER JOIN "
                    sql += "(Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON ItemTypes.ItemTypeId = "
                    sql += "TicketDetails.ItemTypeId) INNER JOIN RemovedItemReasons ON TicketDetails.RemovedItemReasonId = "
                    sql += "RemovedItemReasons.RemovedItemReasonId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
                    sql += "WHERE TicketDetails.RemovedItemReasonId <> 0 And TicketDetails.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " Order By TicketDetails.TimeDateStamp Asc"
                ' TicketTotal is Subtotal - Discount + Tax1 + Tax2 + Tax3. For example, 20 - 2 +
                ' 1.2 + 0.3 + 0 = 19.5. The vatTax switch does not change this expression in any
                ' of the credit card reports. Only non-void card transactions are listed, sorted
                ' by the ticket owner's last name.
                Case "Credit Card Transactions By Server"
                    sql = "SELECT Tickets.TicketId, [Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3] AS TicketTotal, CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TransactionId, "
                    sql += "CreditCardTransactions.TimeDateStamp , CreditCardTransactions.TxResult, CreditCardTransactions.TxAuthNo, CreditCardTransactions.TxReference, "
                    sql += "CreditCardTransactions.TxSeqNo , CreditCardTransactions.Swiped, CreditCardTransactions.CardIssuer, CreditCardTransactions.CardMember, "
                    sql += "CreditCardTransactions.TxAmount , CreditCardTransactions.Gratuity, CreditCardTransactions.Card4, CreditCardTransactions.BarTabId, "
                    sql += "CreditCardTransactions.Void, Users.FirstName, Users.LastName, Tickets.UserId FROM Users INNER JOIN (Tickets INNER JOIN "
                    sql += "(CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId) "
                    sql += "ON Tickets.TicketId = CreditCardTransactions.TicketId) ON Users.UserId = Tickets.UserId Where CreditCardTransactions.Void = 0 "
                    sql += " And CreditCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2 & " Order By Users.LastName Asc"
                ' Unlike the by-server report, this one has no Void test, so voided and non-voided
                ' card transactions both appear. There is no ORDER BY, so rows come back in
                ' whatever order the database returns them.
                Case "Credit Card Transactions By Order ID"
                    sql = "SELECT Tickets.TicketId, [Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3] AS TicketTotal, CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TransactionId,  "
                    sql += "CreditCardTransactions.TimeDateStamp , CreditCardTransactions.TxResult, CreditCardTransactions.TxAuthNo, CreditCardTransactions.TxReference, "
                    sql += "CreditCardTransactions.TxSeqNo , CreditCardTransactions.Swiped, CreditCardTransactions.CardIssuer, CreditCardTransactions.CardMember, "
                    sql += "CreditCardTransactions.TxAmount , CreditCardTransactions.Gratuity, CreditCardTransactions.Card4, CreditCardTransactions.BarTabId, CreditCardTransactions.Void "
                    sql += "FROM Tickets INNER JOIN (CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = "
                    sql += "CreditCardTransactions.TransactionTypeId) ON Tickets.TicketId = CreditCardTransactions.TicketId "
                    sql += " Where CreditCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2

                ' Uses the same columns and joins as the report above, restricted to voided card
                ' transactions with Void <> 0.
                Case "Credit Card Voids By Order ID"
                    sql = "SELECT Tickets.TicketId, [Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3] AS TicketTotal, CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TransactionId,  "
                    sql += "CreditCardTransactions.TimeDateStamp , CreditCardTransactions.TxResult, CreditCardTransactions.TxAuthNo, CreditCardTransactions.TxReference, "
                    sql += "CreditCardTransactions.TxSeqNo , CreditCardTransactions.Swiped, CreditCardTransactions.CardIssuer, CreditCardTransactions.CardMember, "
                    sql += "CreditCardTransactions.TxAmount , CreditCardTransactions.Gratuity, CreditCardTransactions.Card4, CreditCardTransactions.BarTabId, CreditCardTransactions.Void "
                    sql += "FROM Tickets INNER JOIN (CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = "
                    sql += "CreditCardTransactions.TransactionTypeId) ON Tickets.TicketId = CreditCardTransactions.TicketId Where CreditCardTransactions.Void <> 0 "
                    sql += " And CreditCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                ' Returns every column of each non-void card transaction in the range, together
                ' with the name of its transaction type.
                Case "Credit Card Transactions Summary"
                    sql = "SELECT CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.* FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON "
                    sql += "CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId Where CreditCardTransactions.Void = 0 "
                    sql += " And CreditCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                ' BalanceDue is Sum(SaleAmount - DepositAmount) over non-void account
                ' transactions, so sales of 50 and 30 and a deposit of 20 give 60. No date range
                ' applies, so the balance always covers the whole history, which is why both flags
                ' are False. The name expression appears three times, and the ', ' rewrite after
                ' the Select Case changes every copy the same way, so they stay identical.
                Case "House Account Summary"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT CustomerAccounts.CustomerAccountId, [LastName] + ', ' + [FirstName] AS CustomerName, Customers.CustomerId, Sum([SaleAmount]-[DepositAmount]) AS BalanceDue, "
                    sql += "CustomerAccounts.MaximumValue, Count(CustomerAccountTransactions.TransactionId) AS CountOfTransactionId "
                    sql += "FROM (CustomerAccountTransactions INNER JOIN CustomerAccounts ON CustomerAccountTransactions.CustomerAccountId = CustomerAccounts.CustomerAccountId) INNER JOIN "
                    sql += "Customers ON CustomerAccountTransactions.CustomerId = Customers.CustomerId Where CustomerAccountTransactions.Void = 0 GROUP BY CustomerAccounts.CustomerAccountId, [LastName] + ', ' + [FirstName], "
                    sql += "Customers.CustomerId , CustomerAccounts.MaximumValue ORDER BY [LastName] + ', ' + [FirstName];"

                ' This query is identical to the summary above except for its HAVING clause, which
                ' keeps only accounts whose balance is above zero. An account with sales of 40 and
                ' deposits of 40 has a balance of 0 and is left out.
                Case "House Account Summary (Balance Due)"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT CustomerAccounts.CustomerAccountId, [LastName] + ', ' + [FirstName] AS CustomerName, Customers.CustomerId, Sum([SaleAmount]-[DepositAmount]) AS BalanceDue, "
                    sql += "CustomerAccounts.MaximumValue, Count(CustomerAccountTransactions.TransactionId) AS CountOfTransactionId FROM (CustomerAccountTransactions INNER JOIN CustomerAccounts ON "
                    sql += "CustomerAccountTransactions.CustomerAccountId = CustomerAccounts.CustomerAccountId) INNER JOIN Customers ON CustomerAccountTransactions.CustomerId = Customers.CustomerId "
                    sql += "Where CustomerAccountTransactions.Void = 0 GROUP BY CustomerAccounts.CustomerAccountId, [LastName] + ', ' + [FirstName], Customers.CustomerId, CustomerAccounts.MaximumValue Having (((Sum([SaleAmount] - [DepositAmount])) > 0)) ORDER BY [LastName] + ', ' + [FirstName];"

                ' Lists the individual non-void account transactions in the range, sorted by
                ' TransactionId rather than by time stamp.
                Case "House Account Transactions"
                    sql = "SELECT [LastName] + ', ' + [FirstName] AS CustomerName, CustomerAccountTransactions.TimeDateStamp, CustomerAccountTransactions.SaleAmount, "
                    sql += "CustomerAccountTransactions.DepositAmount , CustomerAccountTransactions.TicketId, CustomerAccounts.CustomerAccountId, CustomerAccountTransactions.TransactionId "
                    sql += "FROM (CustomerAccountTransactions INNER JOIN CustomerAccounts ON CustomerAccountTransactions.CustomerAccountId = CustomerAccounts.CustomerAccountId) "
                    sql += "INNER JOIN Customers ON CustomerAccountTransactions.CustomerId = Customers.CustomerId "
                    sql += "WHERE CustomerAccountTransactions.Void = 0 And CustomerAccountTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                    sql += " ORDER BY CustomerAccountTransactions.TransactionId;"

                ' CurrentValue is total added value minus total spent, so 100 added and 35 spent
                ' give 65. The range is tested only on GiftCards.TimeDateStamp, the card row's own
                ' stamp. It therefore picks cards by that date, while the sums cover all of each
                ' card's non-void transactions whatever their dates.
                Case "Gift Card Summary (All)"
                    sql = "SELECT GiftCards.GiftCardID, GiftCards.GiftCardStripe, [LastName] + ', ' +[FirstName] AS [SoldBy], Sum([AddValueAmount])-Sum([SaleAmount]) AS [CurrentValue], "
                    sql += "GiftCards.Disable AS Disabled, GiftCards.Expires, GiftCards.TimeDateStamp AS [SoldOn] FROM (GiftCardTransactions INNER JOIN GiftCards ON GiftCardTransactions.GiftCardStripe = "
                    sql += "GiftCards.GiftCardStripe) INNER JOIN Users ON GiftCards.UserId = Users.UserId Where (GiftCardTransactions.Void = 0) And "
                    sql += "GiftCards.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                    sql += " GROUP BY GiftCards.GiftCardID, GiftCards.GiftCardStripe, [LastName]+ ', ' + [FirstName], GiftCards.Disable, GiftCards.Expires, GiftCards.TimeDateStamp Order By GiftCards.GiftCardId;"
                ' Adds two tests to the report above: Disable = 0, and Expires on or after the
                ' value of StandardDate(Now). That value is fixed when this text is built, not
                ' when the query runs. A card whose Expires equals that value is still included,
                ' because the test is >=.
                Case "Gift Card Summary (Active)"
                    sql = "SELECT GiftCards.GiftCardID, GiftCards.GiftCardStripe, [LastName] + ', ' +[FirstName] AS [SoldBy], Sum([AddValueAmount])-Sum([SaleAmount]) AS [CurrentValue], "
                    sql += "GiftCards.Disable AS Disabled, GiftCards.Expires, GiftCards.TimeDateStamp AS [SoldOn] FROM (GiftCardTransactions INNER JOIN GiftCards ON GiftCardTransactions.GiftCardStripe = "
                    sql += "GiftCards.GiftCardStripe) INNER JOIN Users ON GiftCards.UserId = Users.UserId Where (GiftCardTransactions.Void = 0) And (GiftCards.Disable = 0) And (GiftCards.Expires >= '" & Utilities.DateTimeHelpers.StandardDate(Now) & "') And "
                    sql += "GiftCards.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                    sql += " GROUP BY GiftCards.GiftCardID, GiftCards.GiftCardStripe, [LastName]+ ', ' + [FirstName], GiftCards.Disable, GiftCards.Expires, GiftCards.TimeDateStamp Order By GiftCards.GiftCardId;"

                ' Lists non-void gift card transactions with the cashier's name, which is taken
                ' from GiftCardTransactions.UserId.
                Case "Gift Card Transactions"
                    sql = "SELECT GiftCardTransactions.*, [LastName]+ ', ' +[FirstName] AS Cashier "
                    sql += "FROM GiftCardTransactions INNER JOIN Users ON GiftCardTransactions.UserId = Users.UserId Where GiftCardTransactions.Void = 0 And "
                    sql += "GiftCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                ' Mirror of the report above, keeping only rows with Void <> 0.
                Case "Gift Card Transactions (Voids)"
                    sql = "SELECT GiftCardTransactions.*, [LastName]+ ', ' +[FirstName] AS Cashier "
                    sql += "FROM GiftCardTransactions INNER JOIN Users ON GiftCardTransactions.UserId = Users.UserId Where GiftCardTransactions.Void <> 0 And "
                    sql += "GiftCardTransactions.TimeDateStamp BETWEEN " & t1 & " AND " & t2
                ' Lists items whose PLU is greater than zero, in alphabetical order, with no date
                ' filter.
                Case "PLU List"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "Select ItemName, Price, PLU From RegularMenu Where PLU > 0 Order By ItemName Asc"
                ' An item is listed when its SKU is longer than one character, it has a positive
                ' PLU, or it is priced by weight. TaxRate adds the three tax values of the item's
                ' tax rate row, so rates of 5, 2 and 0 give 7.
                Case "Retail Items Summary"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT MenuCategories.MenuCategoryName, RegularMenu.ItemName, RegularMenu.Price, [Tax1Value]+[Tax2Value]+[Tax3Value] AS TaxRate, RegularMenu.Deposit, "
                    sql += "RegularMenu.PriceByWeight , RegularMenu.VerifyAge, RegularMenu.PLU, RegularMenu.SKU FROM MenuCategories INNER JOIN (RegularMenu INNER JOIN Taxes ON "
                    sql += "RegularMenu.TaxRateId = Taxes.TaxRateId) ON MenuCategories.MenuCategoryId = RegularMenu.MenuCategoryId "
                    sql += "Where (((Len([SKU])) > 1)) Or (((RegularMenu.PLU) > 0)) Or (((RegularMenu.PriceByWeight) <> 0)) ORDER BY MenuCategories.MenuCategoryName, RegularMenu.ItemName;"
                ' Produces a count sheet of enabled inventory items, sorted by the aisle's
                ' SortOrder, then category, then item name. It reads current quantity estimates
                ' rather than a date range, so both flags are False.
                Case "Inventory Physical Count"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT InventoryAisles.AisleName, InventoryCategories.InventoryCategory, Inventory.InventoryId, Inventory.ItemName, InventoryUnits.InventoryUnitAbbreviation, "
                    sql += "Inventory.CurrentQuantityEstimate , Inventory.UnitSKU, Inventory.PackSKU, Inventory.CaseSKU, Inventory.ReorderLevel "
                    sql += "FROM InventoryUnits INNER JOIN (InventoryCategories INNER JOIN (InventoryAisles INNER JOIN Inventory ON InventoryAisles.AisleId = "
                    sql += "Inventory.AisleId) ON InventoryCategories.InventoryCategoryId = Inventory.InventoryCategoryId) ON InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId "
                    sql += "Where (((Inventory.Disable) = 0)) ORDER BY InventoryAisles.SortOrder, InventoryCategories.InventoryCategory, Inventory.ItemName"
                ' Lists every discount definition, disabled ones included, because the query has
                ' no WHERE clause.
                Case "Discount Definitions"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT Discounts.DiscountId, Discounts.DiscountName, Discounts.Method, Discounts.Amount, Discounts.Calculation, Discounts.Disable, "
                    sql += "Discounts.StartDate , Discounts.EndDate, Discounts.StartTime, Discounts.EndTime, Discounts.OrderMinimum, "
                    sql += "Discounts.OrderTypeId , Discounts.IdenticalDiscountsPerTicket, Discounts.ItemsPerTicket, Discounts.AllowOtherDiscounts "
                    sql += "FROM Discounts Order By Discounts.DiscountName;"
                ' Returns one row per discount log entry on a non-void ticket in the range. The
                ' user shown is the ticket's owner, through Tickets.UserId.
                Case "Discount Details"
                    sql = "SELECT Tickets.TicketId, Tickets.TimeDateStamp, [LastName]+ ', ' + [FirstName] AS UserName, Discounts.DiscountName, DiscountsLog.TotalAmount "
                    sql += "FROM Users INNER JOIN (Tickets INNER JOIN (Discounts INNER JOIN DiscountsLog ON Discounts.DiscountId = DiscountsLog.DiscountId) ON Tickets.TicketId = DiscountsLog.TicketId) "
                    sql += "ON Users.UserId = Tickets.UserId WHERE Tickets.Void = 0 "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "Order By Tickets.TicketId Asc"
                ' This query does not join Discounts and keeps only log rows whose DiscountId
                ' equals the fixed value 99999. Because Discounts is not joined, those rows appear
                ' even when no Discounts row has that id.
                Case "One-Time Discounts"
                    sql = "SELECT Tickets.TicketId, Tickets.TimeDateStamp, [LastName]+', '+[FirstName] AS UserName, DiscountsLog.TotalAmount "
                    sql += "FROM (Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) INNER JOIN DiscountsLog ON Tickets.TicketId = DiscountsLog.TicketId "
                    sql += "WHERE (Tickets.Void = 0) And (DiscountsLog.DiscountId=99999) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "Order By Tickets.TicketId Asc"
                ' Rows are grouped by DiscountId as well as by name, so two discounts that share a
                ' name stay as separate rows. CountOfTicketId counts joined log rows, not distinct
                ' tickets, so a ticket with two log rows for the same discount is counted twice.
                Case "Discount Summary"
                    sql = "SELECT Discounts.DiscountName, Sum(DiscountsLog.TotalAmount) AS SumOfTotalAmount, Count(Tickets.TicketId) AS CountOfTicketId, Sum(DiscountsLog.TotalItems) AS SumOfTotalItems "
                    sql += "FROM Users INNER JOIN (Tickets INNER JOIN (Discounts INNER JOIN DiscountsLog ON Discounts.DiscountId = DiscountsLog.DiscountId) ON Tickets.TicketId = DiscountsLog.TicketId) ON Users.UserId = Tickets.UserId "
                    sql += "WHERE Tickets.Void = 0 "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY DiscountsLog.DiscountId, Discounts.DiscountName "
                    sql += "ORDER BY Discounts.DiscountName"
                ' These three report names share one query and differ only in the ORDER BY added
                ' below. Users is left-joined on the discount user id, so a discounted line still
                ' appears, with null name columns, when that id matches no user. userName trims
                ' the joined name, so a last name Lee with an empty first name gives Lee and not
                ' 'Lee '. Only non-void tickets, lines that are not removed, and positive pre-tax
                ' discounts are kept.
                Case "Order Item Discounts By Order Item", "Order Item Discounts By Server", "Order Item Discounts By Discount"
                    sql = "Select Users.LastName, Users.FirstName, TicketDetails.PreTaxDiscountAmount, TicketDetails.ItemId, TicketDetails.PreTaxDiscountType, "
                    sql += "TicketDetails.PreTaxDiscountUserId, TicketDetails.PreTaxDiscountId, TicketDetails.PreTaxDiscountCount,  "
                    sql += "TicketDetails.PreTaxDiscountName, rtrim(ltrim(Users.LastName + N' ' + Users.FirstName)) AS userName, TicketDetails.Quantity, "
                    sql += "TicketDetails.Price, TicketDetails.ItemName, TicketDetails.TicketId, TicketDetails.TimeDateStamp "
                    sql += "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketID Left Outer Join "
                    sql += "Users On TicketDetails.PreTaxDiscountUserId = Users.UserId "
                    sql += "Where (Tickets.Void = 0) And (TicketDetails.Removed = 0) And (TicketDetails.PreTaxDiscountAmount > 0) "
                    sql += "And (TicketDetails.TimeDateStamp Between " & t1 & " And " & t2 & ") "
                    ' The outer Case admits only these three names, so exactly one ORDER BY clause
                    ' is always added here.
                    Select Case reportName
                        Case "Order Item Discounts By Order Item"
                            sql += "Order By TicketDetails.ItemName, PreTaxDiscountName"
                        Case "Order Item Discounts By Server"
                            sql += "Order By Users.LastName"
                        Case "Order Item Discounts By Discount"
                            sql += "Order By TicketDetails.PreTaxDiscountName, TicketDetails.ItemName"
                    End Select
                ' Users joins on Tickets.VoidUserId, so the name is the person who voided the
                ' ticket, not its owner. Tickets whose void reason text is 'Combined' or 'Split',
                ' and tickets with a nonzero RefundId, are left out. Those two literals contain no
                ' comma, so the ', ' rewrite after the Select Case leaves them unchanged.
                Case "Voids By Void Reason"
                    sql = "SELECT VoidReasons.VoidReason, Tickets.TicketId, Tickets.TimeDateStamp, Users.LastName, Users.FirstName, Users.UserId, OrderTypes.OrderType, Tickets.TerminalId, Tickets.Subtotal, [Tax1]+[Tax2]+[Tax3] AS Tax "
                    sql += "FROM (Users INNER JOIN (Tickets INNER JOIN VoidReasons ON Tickets.VoidReasonId = VoidReasons.VoidReasonId) ON Users.UserId = Tickets.VoidUserId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
                    sql += "Where (VoidReasons.VoidReason <> 'Combined') And (VoidReasons.VoidReason <> 'Split') And (Tickets.Void <> 0) And (Tickets.RefundId = 0) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "ORDER BY VoidReasons.VoidReason, Tickets.TicketId"
                ' The query is the same as the void-reason report above; only the ORDER BY
                ' differs. It sorts by last name, then Tickets.UserId, then ticket id and reason.
                Case "Voids"
                    sql = "SELECT VoidReasons.VoidReason, Tickets.TicketId, Tickets.TimeDateStamp, Users.LastName, Users.FirstName, Users.UserId, OrderTypes.OrderType, Tickets.TerminalId, Tickets.Subtotal, [Tax1]+[Tax2]+[Tax3] AS Tax "
                    sql += "FROM (Users INNER JOIN (Tickets INNER JOIN VoidReasons ON Tickets.VoidReasonId = VoidReasons.VoidReasonId) ON Users.UserId = Tickets.VoidUserId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
                    sql += "Where (VoidReasons.VoidReason <> 'Combined') And (VoidReasons.VoidReason <> 'Split') And (Tickets.Void <> 0) And (Tickets.RefundId = 0) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "ORDER BY LastName, Tickets.userId, Tickets.TicketId, VoidReasons.VoidReason"
                ' TicketTotal adds the gratuity, surcharge and delivery charge to the taxed
                ' subtotal and subtracts the discount. Both Tickets and Transactions have a
                ' GratuityAmount column, so every use names its table. The filter keeps
                ' transactions whose own gratuity is above zero, on non-void tickets.
                Case "Non Cash Gratuities"

                    sql = "SELECT  Transactions.GratuityAmount, ([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[Tickets].[GratuityAmount]+[Tickets].[SurchargeAmount]+[Tickets].[DeliveryCharge]) AS TicketTotal, "
                    sql += " TransactionTypes.TransactionType , Transactions.Amount, Users.FirstName, Users.MiddleName, "
                    sql += "Users.LastName , Transactions.TransactionId, Transactions.TicketId, OrderTypes.OrderType, Transactions.TimeDateStamp, Transactions.UserId "
                    sql += "FROM TransactionTypes INNER JOIN ((Users INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) "
                    sql += "ON Users.UserId = Tickets.UserId) INNER JOIN OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId) ON "
                    sql += "TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                    sql += "WHERE (((Transactions.Void)=0)) And ([Transactions].[GratuityAmount]>0) And ([Tickets].[Void]=0) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "Order By [Users].[LastName] Asc, [Transactions].[GratuityAmount] Desc "
                    ' With vatTax, the three tax terms are removed from TicketTotal only, which
                    ' becomes ([Subtotal]-[Discount]+...). For example, with Subtotal 10, taxes 1
                    ' and 0.5, discount 0, gratuity 2 and no other charges, the total drops from
                    ' 13.5 to 12. The search text must match exactly, spaces included, or nothing
                    ' is removed.
                    If vatTax = True Then
                        sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
                    End If

                ' ShiftDuration turns the minute difference into hours: 08:00 to 16:30 gives 510 /
                ' 60 = 8.5. The cast comes before the division because integer division would give
                ' 8. Open shifts with a null ShiftEnd are skipped. The range is tested on
                ' ShiftStart only, so a shift that starts before t2 and ends after it is still
                ' listed. The doubled quotes in the VB string produce "mi" in the SQL.
                Case "Employee Hours"

                    sql = "SELECT TimeSheet.TimeSheetId, TimeSheet.GratuitiesCash, TimeSheet.GratuitiesNonCash, (TimeSheet.GratuitiesCash + TimeSheet.GratuitiesNonCash) As GratuitiesTotal, TimeSheet.TipableSales, Permissions.Permission, TimeSheet.TimeSheetId, TimeSheet.UserId, Users.FirstName, Users.MiddleName, Users.LastName, TimeSheet.ShiftStart, "
                    sql += "TimeSheet.ShiftEnd, cast(DateDiff(""mi"",[ShiftStart],[ShiftEnd]) as float)/60 AS ShiftDuration, TimeSheet.HourlyPay,TimeSheet.OTHours1,TimeSheet.OTHours2,TimeSheet.LaborCost "
                    sql += "FROM Permissions INNER JOIN (Users INNER JOIN TimeSheet ON Users.UserId = TimeSheet.UserId) ON Permissions.PermissionId = TimeSheet.PermissionId "
                    sql += "Where (NOT (TimeSheet.ShiftEnd IS NULL)) And TimeSheet.ShiftStart BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " Order By Users.LastName + N' ' + Users.FirstName, TimeSheet.TimeSheetId Asc"
                ' Sums tax for each calendar month of non-void tickets, adding the matching
                ' BarTaxInc amount to each tax column. SumSubtotal includes tax unless the VAT
                ' replacement below removes it.
                Case "Tax Collected By Month"
                    sql = "SELECT Sum(Tax1+BarTaxInc1) AS SumTax1, Sum(Tax2+BarTaxInc2) AS SumTax2, Sum(Tax3+BarTaxInc3) AS SumTax3, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS SumSubtotal, "
                    sql += "Sum(GratuityAmount) As GratuitiesTotal, Sum(SurchargeAmount) As SurchargeTotal, Sum(Discount) As DiscountTotal, "
                    sql += "Year([TimeDateStamp]) AS TaxYear, Month([TimeDateStamp]) AS TaxMonth From Tickets "
                    sql += "WHERE (Tickets.Void =0) AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Year([TimeDateStamp]), Month([TimeDateStamp]) ORDER BY Year([TimeDateStamp]), Month([TimeDateStamp]);"

                    ' The search text must equal the SumSubtotal expression character for
                    ' character. With vatTax, a month with Subtotal 100 and taxes totalling 8
                    ' reports SumSubtotal 100 instead of 108. The SumTax columns are not changed.
                    If vatTax Then
                        sql = sql.Replace("Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "Sum([Subtotal])")
                    End If
                ' Returns the same totals as the monthly report, grouped by year and by the week
                ' number that datepart gives for "ww". That week number depends on the database's
                ' first-day-of-week setting.
                Case "Tax Collected By Calendar Week"
                    sql = "SELECT Sum(Tax1+BarTaxInc1) AS SumTax1, Sum(Tax2+BarTaxInc2) AS SumTax2, Sum(Tax3+BarTaxInc3) AS SumTax3, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS SumSubtotal, "
                    sql += "Sum(GratuityAmount) As GratuitiesTotal, Sum(SurchargeAmount) As SurchargeTotal, Sum(Discount) As DiscountTotal, "
                    sql += "Year([TimeDateStamp]) AS TaxYear,  datepart(""ww"", [TimeDateStamp]) AS TaxWeek From Tickets "
                    sql += "WHERE (Tickets.Void = 0) AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Year([TimeDateStamp]), datepart(""ww"", [TimeDateStamp]) ORDER BY Year([TimeDateStamp]), datepart(""ww"", [TimeDateStamp])"

                    ' Applies the same exact-text replacement as the monthly report, so editing
                    ' the SumSubtotal text here also requires editing this search string.
                    If vatTax Then
                        sql = sql.Replace("Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "Sum([Subtotal])")
                    End If
                ' The day label is built as text from the month and the day. str pads a number on
                ' the left to ten characters, and only the day part is trimmed, so 5 March gives
                ' leading spaces followed by 3-5. The same expression appears in GROUP BY and
                ' ORDER BY, so all three copies must be changed together.
                Case "Tax Collected By Business Day"
                    sql = "SELECT Sum(Tax1+BarTaxInc1) AS SumTax1, Sum(Tax2+BarTaxInc2) AS SumTax2, Sum(Tax3+BarTaxInc3) AS SumTax3, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS SumSubtotal, "
                    sql += "Sum(GratuityAmount) As GratuitiesTotal, Sum(SurchargeAmount) As SurchargeTotal, Sum(Discount) As DiscountTotal, "
                    sql += "Year([TimeDateStamp]) AS TaxYear,  str(DATEPART(mm, [TimeDateStamp])) + N'-' + lTrim(str(DATEPART(dd, [TimeDateStamp]))) AS TaxDay From Tickets "
                    sql += "WHERE (Tickets.Void =0) AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Year([TimeDateStamp]), str(DATEPART(mm, [TimeDateStamp])) + N'-' + lTrim(str(DATEPART(dd, [TimeDateStamp]))) "
                    sql += "ORDER BY Year([TimeDateStamp]), str(DATEPART(mm, [TimeDateStamp])) + N'-' + lTrim(str(DATEPART(dd, [TimeDateStamp])))"

                    ' Applies the same replacement as the other two tax reports.
                    If vatTax Then
                        sql = sql.Replace("Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "Sum([Subtotal])")
                    End If
                ' No query is built for these two names. sql holds a plain English message
                ' instead, which still passes through the rewrite below and is stored as Sql. Only
                ' the start date is flagged as used.
                Case "Inventory Daily Totals - All Items", "Inventory Daily Totals - Active Items"
                    sql = "The sql queries are not available for this report because the report uses multiple nested queries."
                    si.StartDateEnabled = True
                    si.EndDateEnabled = False
                ' Lists enabled inventory items with their supplier, aisle, unit and pack details.
                ' Because the join to Suppliers is an inner join, an item whose SupplierId matches
                ' no supplier does not appear.
                Case "Inventory Items Summary"
                    si.StartDateEnabled = False
                    si.EndDateEnabled = False
                    sql = "SELECT InventoryCategories.InventoryCategory, Inventory.InventoryId, Inventory.ItemName, Inventory.TimeDateStamp, Suppliers.Supplier,  "
                    sql += "Inventory.CaseSKU, Inventory.CaseCost , Inventory.ReorderLevel, Inventory.MaximumQuantity, Inventory.ItemsPerPack, "
                    sql += "Inventory.PacksPerCase, Inventory.CurrentQuantityEstimate, Inventory.CurrentQuantityActual, InventoryAisles.AisleName , "
                    sql += "InventoryUnits.InventoryUnitAbbreviation FROM Suppliers INNER JOIN (InventoryUnits INNER JOIN "
                    sql += "(InventoryAisles INNER JOIN (InventoryCategories INNER JOIN Inventory ON InventoryCategories.InventoryCategoryId = "
                    sql += "Inventory.InventoryCategoryId) ON InventoryAisles.AisleId = Inventory.AisleId) ON InventoryUnits.InventoryUnitId = "
                    sql += "Inventory.InventoryUnitId) ON Suppliers.SupplierId = Inventory.SupplierId Where (((Inventory.Disable) = 0)) "
                    sql += " ORDER BY InventoryCategories.InventoryCategory, Inventory.ItemName;"
                ' Usage rows are linked to tickets through TicketDetailsId, and the range is
                ' tested on the ticket's time stamp. The nested join puts Inventory,
                ' InventoryUnits, Suppliers and InventoryUsage in one group, and the final ON
                ' links that group to TicketDetails. This query has no ticket void test.
                Case "Inventory Usage Summary"
                    sql = "SELECT Inventory.ItemName, InventoryUnits.InventoryUnit, Suppliers.Supplier, SUM(InventoryUsage.QtyUsed) AS SumQty, SUM(InventoryUsage.Cost) AS SumCost "
                    sql += "FROM TicketDetails INNER JOIN  Tickets ON TicketDetails.TicketId = Tickets.TicketId INNER JOIN "
                    sql += "Inventory INNER JOIN InventoryUnits ON Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId INNER JOIN "
                    sql += "Suppliers ON Inventory.SupplierId = Suppliers.SupplierId INNER JOIN "
                    sql += "InventoryUsage ON Inventory.InventoryId = InventoryUsage.InventoryItemId ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId "
                    sql += "WHERE (Tickets.TimeDateStamp BETWEEN " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Inventory.ItemName, InventoryUnits.InventoryUnit, Suppliers.Supplier ORDER BY Inventory.ItemName"
                ' The query text is identical to the usage summary above; both group by item, unit
                ' and supplier.
                Case "Inventory Usage By Supplier"
                    sql = "SELECT Inventory.ItemName, InventoryUnits.InventoryUnit, Suppliers.Supplier, SUM(InventoryUsage.QtyUsed) AS SumQty, SUM(InventoryUsage.Cost) AS SumCost "
                    sql += "FROM TicketDetails INNER JOIN  Tickets ON TicketDetails.TicketId = Tickets.TicketId INNER JOIN "
                    sql += "Inventory INNER JOIN InventoryUnits ON Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId INNER JOIN "
                    sql += "Suppliers ON Inventory.SupplierId = Suppliers.SupplierId INNER JOIN "
                    sql += "InventoryUsage ON Inventory.InventoryId = InventoryUsage.InventoryItemId ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId "
                    sql += "WHERE (Tickets.TimeDateStamp BETWEEN " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Inventory.ItemName, InventoryUnits.InventoryUnit, Suppliers.Supplier ORDER BY Inventory.ItemName"
                ' Uses the same usage join with InventoryCategories in place of Suppliers, grouped
                ' and sorted by category and then item.
                Case "Inventory Usage By Category"
                    sql = "Select InventoryCategories.InventoryCategory, Inventory.ItemName, InventoryUnits.InventoryUnit, "
                    sql += "SUM(InventoryUsage.QtyUsed) As SumQty, SUM(InventoryUsage.Cost) As SumCost From TicketDetails INNER Join "
                    sql += "Tickets On TicketDetails.TicketId = Tickets.TicketId INNER Join Inventory INNER Join "
                    sql += "InventoryUnits On Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId INNER Join "
                    sql += "InventoryCategories On Inventory.InventoryCategoryId = InventoryCategories.InventoryCategoryId INNER Join "
                    sql += "InventoryUsage On Inventory.InventoryId = InventoryUsage.InventoryItemId ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId "
                    sql += "Where (Tickets.TimeDateStamp BETWEEN " & t1 & " AND " & t2 & ") "
                    sql += "Group By InventoryCategories.InventoryCategory, Inventory.ItemName, InventoryUnits.InventoryUnit "
                    sql += "Order By InventoryCategories.InventoryCategory, Inventory.ItemName"
                ' DayNumber and DayName come from the ticket's time stamp. The number given to
                ' each weekday follows the database's first-day setting, and the name follows its
                ' language setting. Rows are sorted by that number, so days appear in week order.
                Case "Inventory Usage By Weekday"

                    sql = "Select DatePart(dw, Tickets.TimeDateStamp) As DayNumber,  DATENAME(dw, Tickets.TimeDateStamp) As DayName, InventoryCategories.InventoryCategory, Inventory.ItemName, InventoryUnits.InventoryUnit, SUM(InventoryUsage.QtyUsed) As SumQty, "
                    sql += "SUM(InventoryUsage.Cost) As SumCost From TicketDetails INNER Join Tickets On TicketDetails.TicketId = Tickets.TicketId INNER Join Inventory "
                    sql += "INNER Join InventoryUnits On Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId INNER Join InventoryCategories On Inventory.InventoryCategoryId = InventoryCategories.InventoryCategoryId "
                    sql += "INNER Join InventoryUsage On Inventory.InventoryId = InventoryUsage.InventoryItemId ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId "
                    sql += "Where(Tickets.TimeDateStamp BETWEEN " & t1 & " AND " & t2 & ") "
                    sql += "Group By datepart(dw, Tickets.TimeDateStamp),InventoryCategories.InventoryCategory, Inventory.ItemName, InventoryUnits.InventoryUnit ,DATENAME(dw, Tickets.TimeDateStamp) "
                    sql += "Order By datepart(dw, Tickets.TimeDateStamp), InventoryCategories.InventoryCategory, Inventory.ItemName"
                ' ReceivedBy joins the last and first name with a plain space and no comma, so the
                ' ', ' rewrite below leaves it unchanged. Rows are sorted by supplier, then by
                ' receipt id.
                Case "Inventory Received By Supplier"
                    sql = "SELECT Suppliers.Supplier, Inventory.ItemName, InventoryReceived.UnitCost, InventoryReceived.QtyReceived, InventoryReceived.QtyRemaining, InventoryReceived.UserId, InventoryReceived.InvoiceNumber, InventoryReceived.TimeDateStamp, Users.LastName+' '+Users.FirstName AS ReceivedBy, InventoryUnits.InventoryUnitAbbreviation "
                    sql += "FROM InventoryUnits INNER JOIN (((InventoryReceived INNER JOIN Suppliers ON InventoryReceived.SupplierId = Suppliers.SupplierId) INNER JOIN Inventory ON InventoryReceived.InventoryItemId = Inventory.InventoryId) INNER JOIN Users ON InventoryReceived.UserId = Users.UserId) ON InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId "
                    sql += "Where InventoryReceived.TimeDateStamp Between " & t1 & " AND " & t2 & " "
                    sql += "Order By Suppliers.Supplier Asc, InventoryReceived.InventoryReceivedId Asc"
                ' Returns the same receipts as the report above, adding the category through
                ' Inventory.InventoryCategoryId, sorted by category and then receipt id.
                Case "Inventory Received By Category"
                    sql = "SELECT Suppliers.Supplier, Inventory.ItemName, InventoryReceived.UnitCost, InventoryReceived.QtyReceived, InventoryReceived.QtyRemaining, InventoryReceived.UserId, InventoryReceived.InvoiceNumber, InventoryReceived.TimeDateStamp, Users.LastName+' '+Users.FirstName AS ReceivedBy, InventoryUnits.InventoryUnitAbbreviation, InventoryCategories.InventoryCategory "
                    sql += "FROM InventoryCategories INNER JOIN (InventoryUnits INNER JOIN (((InventoryReceived INNER JOIN Suppliers ON InventoryReceived.SupplierId = Suppliers.SupplierId) INNER JOIN Inventory ON InventoryReceived.InventoryItemId = Inventory.InventoryId) INNER JOIN Users ON InventoryReceived.UserId = Users.UserId) ON InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId) ON InventoryCategories.InventoryCategoryId = Inventory.InventoryCategoryId "
                    sql += "Where InventoryReceived.TimeDateStamp Between " & t1 & " AND " & t2 & " "
                    sql += "Order By InventoryCategories.InventoryCategory Asc, InventoryReceived.InventoryReceivedId Asc"
                ' Both payout report names run the same query with the same sort order. TxDate
                ' casts the time stamp to a date, which drops the time of day. GROUP BY lists
                ' every selected column plus the full time stamp, so rows that differ in any of
                ' them stay separate.
                Case "Payouts By Date", "Payouts By Recipient"
                    sql = "Select PaidOutTransactions.PaidOutId, PaidOutTransactions.PaidOutReasonId, PaidOutTransactions.PaidOutAmount, PaidOutTransactions.Notes, "
                    sql += "Cast(PaidOutTransactions.TimeDateStamp As Date) As TxDate, "
                    sql += "PaidOutVendors.PaidOutVendor, PaidOutReasons.PaidOutReason, Users.FirstName +' ' + Users.LastName As Cashier "
                    sql += "From PaidOutTransactions INNER Join "
                    sql += "PaidOutReasons ON PaidOutTransactions.PaidOutReasonId = PaidOutReasons.PaidOutReasonId INNER JOIN "
                    sql += "PaidOutVendors ON PaidOutTransactions.PaidOutVendorId = PaidOutVendors.PaidOutVendorId INNER JOIN "
                    sql += "Users ON PaidOutTransactions.UserId = Users.UserId "
                    sql += "WHERE(PaidOutTransactions.Void = 0) And (PaidOutTransactions.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "Group By CAST(PaidOutTransactions.TimeDateStamp As Date),PaidOutTransactions.PaidOutId, PaidOutTransactions.PaidOutReasonId, "
                    sql += "PaidOutTransactions.PaidOutAmount, PaidOutTransactions.Notes,  PaidOutVendors.PaidOutVendor, PaidOutReasons.PaidOutReason, "
                    sql += "Users.FirstName , Users.LastName ,PaidOutTransactions.TimeDateStamp "
                    sql += "ORDER BY PaidOutTransactions.TimeDateStamp, PaidOutVendors.PaidOutVendor  "
                ' SumOfPrice multiplies price by quantity for each line and sums the results for
                ' each category and item. Two lines of an item at 5.00 with quantities 2 and 1
                ' give 15.00. Lines are limited by the literal ItemTypeId 3 and by ItemStatusId
                ' not equal to 3, and items are matched to BarMenu by ItemId.
                Case "Bar Item Sales"
                    sql = "SELECT MenuCategories.MenuCategoryName, TicketDetails.ItemName, Sum([Quantity]) AS SumOfQuantity, Sum([TicketDetails].[Price]*[Quantity]) AS SumOfPrice "
                    sql += "FROM (MenuCategories INNER JOIN BarMenu ON MenuCategories.MenuCategoryId = BarMenu.MenuCategoryId) INNER JOIN (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON BarMenu.BarItemId = TicketDetails.ItemId "
                    sql += "WHERE (((Tickets.Void)=0) AND ((TicketDetails.ItemTypeId)=3) AND ((Tickets.TimeDateStamp) Between " & t1 & " AND " & t2 & ") AND ((TicketDetails.ItemStatusId)<>3)) "
                    sql += "GROUP BY MenuCategories.MenuCategoryName, TicketDetails.ItemName ORDER BY MenuCategories.MenuCategoryName, TicketDetails.ItemName "
                ' SumOfPrice here adds the line prices without multiplying by Quantity, unlike the
                ' item sales report. The Price > 0 test reads the BarOptionals table as it is when
                ' the query runs, not the price on the ticket line.
                Case "Bar Modifier Sales"
                    sql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS SumOfQuantity, Sum(TicketDetails.Price) AS SumOfPrice "
                    sql += "FROM BarOptionals INNER JOIN (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON BarOptionals.BarOptionalId = TicketDetails.ItemId "
                    sql += "Where (BarOptionals.Price > 0) And (TicketDetails.ItemTypeId = 9) And (Tickets.Void = 0)  AND ((TicketDetails.ItemStatusId)<>3)"
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY TicketDetails.ItemName ORDER BY TicketDetails.ItemName;"

                ' Accepts item type ids 1 and 4, matches items to RegularMenu by ItemId, and
                ' groups them under their menu category.
                Case "Regular and Retail Item Sales"
                    sql = "SELECT MenuCategories.MenuCategoryName, TicketDetails.ItemName, Sum([Quantity]) AS SumOfQuantity, Sum([TicketDetails].[Price]*[Quantity]) AS SumOfPrice "
                    sql += "FROM (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) INNER JOIN (MenuCategories INNER JOIN RegularMenu ON "
                    sql += "MenuCategories.MenuCategoryId = RegularMenu.MenuCategoryId) ON TicketDetails.ItemId = RegularMenu.RegularItemId "
                    sql += "Where (Tickets.Void = 0) And (TicketDetails.ItemTypeId = 1 or TicketDetails.ItemTypeId = 4) And (TicketDetails.ItemStatusId <> 3) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY MenuCategories.MenuCategoryName, TicketDetails.ItemName ORDER BY MenuCategories.MenuCategoryName, TicketDetails.ItemName;"

                ' Modifiers are grouped by their optional group description. As with bar
                ' modifiers, Price is summed without Quantity, and only options whose current menu
                ' price is above zero are counted.
                Case "Regular Modifier Sales"
                    sql = "SELECT OptionalGroups.OptionalGroupDescription, TicketDetails.ItemName, Sum([Quantity]) AS SumOfQuantity, "
                    sql += "Sum(TicketDetails.Price) AS SumOfPrice FROM Tickets INNER JOIN (TicketDetails INNER JOIN (OptionalGroups INNER JOIN "
                    sql += "Optionals ON OptionalGroups.OptionalGroupId = Optionals.OptionalGroupId) ON TicketDetails.ItemId = Optionals.OptionalId) ON "
                    sql += "Tickets.TicketId = TicketDetails.TicketId Where (Optionals.Price > 0) And (TicketDetails.ItemTypeId = 8) And (Tickets.Void = 0) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY OptionalGroups.OptionalGroupDescription, TicketDetails.ItemName Order By OptionalGroups.OptionalGroupDescription, TicketDetails.ItemName;"

                ' An item counts as retail when its category has IsRetail = 1, its SKU is longer
                ' than one character, its PLU is nonzero, or it is priced by weight. Only item
                ' type id 1 is accepted, so lines of type 4, which the report above includes, are
                ' left out.
                Case "Retail Sales By Category"
                    sql = "SELECT MenuCategories.MenuCategoryName, TicketDetails.ItemName, Sum([Quantity]) AS SumOfQuantity, Sum([TicketDetails].[Price]*[Quantity]) AS SumOfPrice "
                    sql += "FROM (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) INNER JOIN (MenuCategories INNER JOIN RegularMenu ON "
                    sql += "MenuCategories.MenuCategoryId = RegularMenu.MenuCategoryId) ON TicketDetails.ItemId = RegularMenu.RegularItemId "
                    sql += "Where (Tickets.Void = 0) And (MenuCategories.IsRetail=1 Or len(SKU)>1 or PLU <> 0 or PriceByWeight <> 0) And (TicketDetails.ItemStatusId<>3) And (TicketDetails.ItemTypeId = 1) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY MenuCategories.MenuCategoryName, TicketDetails.ItemName ORDER BY MenuCategories.MenuCategoryName, TicketDetails.ItemName;"
                ' Groups non-void tickets by the hour of their time stamp, so tickets at 11:15 and
                ' 11:50 both fall in hour 11. MaxOrder and MinOrder give the largest and smallest
                ' taxed ticket total in each hour.
                Case "Sales By Hour"
                    sql = "SELECT datepart(""hh"",[TimeDateStamp]) AS SalesByHour, Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests,"
                    sql += " Sum(Tickets.Subtotal) AS SumOfSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) AS SumOfGratuityAmount,"
                    sql += " Sum(Tickets.Discount) AS SumOfDiscount, Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3])"
                    sql += " AS MinOrder From Tickets Where Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " GROUP BY datepart(""hh"",[TimeDateStamp]) Order By datepart(""hh"",[TimeDateStamp]);"

                    ' The search text begins with an opening parenthesis followed by [Subtotal].
                    ' It therefore matches the Max and Min expressions but not
                    ' Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, which stays in the output whether or
                    ' not vatTax is set.
                    If vatTax = True Then
                        sql = sql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                    'Vat Pos change
                    subSql = "SELECT Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests, Sum(Tickets.Subtotal) AS SumOfSubtotal, "
                    ' subSql repeats the same totals with no GROUP BY, which gives a single row
                    ' for the whole range; it becomes SubReportSql.
                    subSql += " Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) AS SumOfGratuityAmount, Sum(Tickets.Discount) AS SumOfDiscount,  "
                    subSql += " Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MinOrder From Tickets "
                    subSql += " Where Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    subSql += t1 & " AND " & t2 & ""

                    ' The same replacement is applied to subSql, so the range-wide Max and Min
                    ' agree with the hourly rows.
                    If vatTax = True Then
                        subSql = subSql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                ' CountOfItemName and SumOfQuantity are both Sum([Quantity]), so they always hold
                ' the same value. SumPriceTax adds each line's Tax to its extended price: price
                ' 4.00, quantity 3 and tax 0.96 give 12.96. Grouping also includes ItemTypeId, so
                ' two item types that share a ReportCaption stay as separate rows with the same
                ' caption.
                Case "Sales By Item Type"
                    sql = "SELECT ItemTypes.ReportCaption, sum([Quantity]) AS CountOfItemName, TicketDetails.ItemName, "
                    sql += "Sum([Quantity]) AS SumOfQuantity, Sum([Price]*[Quantity])  AS SumOfPrice,"
                    sql += "Sum(([Price]*[Quantity])+[Tax]) AS SumPriceTax "
                    sql += "FROM ItemTypes INNER JOIN (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON "
                    sql += "ItemTypes.ItemTypeId = TicketDetails.ItemTypeId "
                    sql += "Where (((Tickets.Void) = 0) And ((TicketDetails.ItemStatusId) <> 3)) "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") " 'Added by Pos vat change
                    sql += "GROUP BY ItemTypes.ReportCaption, TicketDetails.ItemName, ItemTypes.ItemTypeId "
                    sql += "ORDER BY ItemTypes.ReportCaption, TicketDetails.ItemName;"


                ' Returns the same totals as Sales By Hour, grouped by order type through the
                ' OrderTypes join. A ticket whose OrderTypeId matches no order type is missing
                ' from the grouped rows but is still counted in subSql, which has no join.
                Case "Sales By Order Type"
                    sql = "SELECT OrderTypes.OrderType, Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests, " 'Added by Pos vat change
                    sql += "Sum(Tickets.Subtotal) AS SumOfSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) " 'Added by Pos vat change
                    sql += "AS SumOfGratuityAmount, Sum(Tickets.Discount) AS SumOfDiscount, Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MinOrder FROM Tickets INNER JOIN OrderTypes ON "
                    sql += "Tickets.OrderTypeId = OrderTypes.OrderTypeId Where Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    sql += t1 & " AND " & t2
                    sql += " GROUP BY OrderTypes.OrderType;"
                    ' Uses the same parenthesis-anchored replacement as the hourly report, so it
                    ' changes only MaxOrder and MinOrder.
                    If vatTax = True Then
                        sql = sql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                    'Vat Pos change
                    subSql = "SELECT Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests, Sum(Tickets.Subtotal) AS SumOfSubtotal, "
                    ' This subSql matches the hourly report's character for character, so all
                    ' three Sales By cases produce the same range-wide totals query.
                    subSql += " Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) AS SumOfGratuityAmount, Sum(Tickets.Discount) AS SumOfDiscount,  "
                    subSql += " Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MinOrder From Tickets "
                    subSql += " Where Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    subSql += t1 & " AND " & t2 & ""

                    If vatTax = True Then
                        subSql = subSql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                ' Rows are grouped by TerminalId directly from Tickets with no join, so every
                ' non-void ticket in the range falls into some group. Summing the grouped counts
                ' and totals therefore gives the subSql figures.
                Case "Sales By Pos Station"
                    sql = "SELECT Tickets.TerminalId, Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests, "
                    sql += "Sum(Tickets.Subtotal) AS SumOfSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) AS SumOfGratuityAmount, "
                    sql += "Sum(Tickets.Discount) AS SumOfDiscount, Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MinOrder "
                    sql += "From Tickets Where Tickets.Void = 0 "
                    sql += "AND (Tickets.TimeDateStamp Between " & t1 & " AND " & t2 & ") "
                    sql += "GROUP BY Tickets.TerminalId;"
                    If vatTax = True Then
                        sql = sql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                    ' As in the two cases above, subSql totals the same tickets without grouping,
                    ' and vatTax is applied to it separately below.
                    subSql = "SELECT Count(Tickets.TicketId) AS CountOfTicketId, Sum(Tickets.Guests) AS SumOfGuests, Sum(Tickets.Subtotal) AS SumOfSubtotal, "
                    subSql += " Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum(Tickets.GratuityAmount) AS SumOfGratuityAmount, Sum(Tickets.Discount) AS SumOfDiscount,  "
                    subSql += " Max([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MaxOrder, Min([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS MinOrder From Tickets "
                    subSql += " Where Tickets.Void = 0 AND Tickets.TimeDateStamp BETWEEN "
                    subSql += t1 & " AND " & t2 & ""

                    If vatTax = True Then
                        subSql = subSql.Replace("([Subtotal]+[Tax1]+[Tax2]+[Tax3])", "([Subtotal])") 'Vat Pos change
                    End If
                ' Returns tickets in the range with the literal OrderTypeId 3, sorted by ticket
                ' id; no Void test is applied.
                Case "Deliveries"
                    sql = "Select TicketId, UserId, CustomerDetailsId, TimeDateStamp From Tickets Where OrderTypeId = 3 And "
                    sql += "TimeDateStamp Between " & t1 & " AND " & t2 & " Order By TicketId"
            End Select

            ' Rewrites every ', ' string literal as N', ', which SQL Server reads as a Unicode
            ' literal, so [LastName] + ', ' + [FirstName] becomes [LastName] + N', ' +
            ' [FirstName]. It runs on the finished sql of every case but not on subSql. It matches
            ' only the exact sequence quote, comma, space, quote, so ' ' separators and other
            ' literals stay unchanged.
            sql = sql.Replace("', '", "N', '")
            ' Sql and SubReportSql are assigned only after the Select Case and the rewrite, so an
            ' exception anywhere above means this object is never returned.
            si.Sql = sql
            si.SubReportSql = subSql

            ' Assigning to the function name sets the return value, and execution then leaves the
            ' Try block normally.
            StandardReportSql = si


        Catch ex As Exception
            ' The exception is written to the error log and not rethrown here. The caller gets a
            ' new StandardReportInfo instead of the one built above, so any date flags or SQL
            ' already set on that one are discarded.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            StandardReportSql = New LormeTia.StandardReportInfo
        End Try

    End Function







End Class
