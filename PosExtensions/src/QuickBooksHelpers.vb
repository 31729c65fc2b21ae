' Reads totals and records from the point-of-sale SQL Server database for QuickBooks: sales by
' item type, tax, discount, paid-out, payment and card totals over a business-day range, plus time
' sheets, update-log rows and saved sales receipts. The range methods build query text with
' #-delimited bounds from QuickBooksDateTimeHelpers.CalculateStartTime and CalculateEndTime, may
' drop the archived filter, and pass the text through DatabaseRoutines.CleanSql. They then open a
' new SqlConnection from SettingsHelpers.ConnectionString.ConnString(False) and read one
' aggregate. No state is shared between calls; each method opens and closes its own connection or
' AppDBContext. Errors caught in the Try blocks are logged to ErrorLog and replaced by a neutral
' result, so a failed total reads as 0.0, the same as a range with no sales.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers

Public Class QuickBooksHelpers
    ''' <summary>
    ''' Sums Quantity times Price over detail lines of one item type whose ticket is settled and not
    ''' void, whose line has ItemStatusId 1, and which are not marked removed. The ticket's
    ''' TimeDateStamp must fall in the range. For example, lines of 2 at 3.50 and 1 at 4.00 give
    ''' 11.0.
    ''' </summary>
    Public Shared Async Function GetItemSalesTotal(itemTypeId As Integer, dtStartBusinessDay As Date,
                                                   dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dSalesTotal As Double = 0.0

            Dim strSql = ""
            strSql = "SELECT Sum(CDbl([Quantity])*CDbl([Price])) As TotalSales From Tickets Inner Join TicketDetails "
            strSql &= "On Tickets.TicketId = TicketDetails.TicketId "
            strSql &= "Where Tickets.Archived <> 0 And Tickets.Settled <> 0 And Tickets.Void = 0 And TicketDetails.ItemStatusId = 1 And "
            ' itemTypeId is concatenated into the text, so the filter is always an exact integer
            ' match on TicketDetails.ItemTypeId.
            strSql &= "(TicketDetails.Removed = 0 Or TicketDetails.Removed Is Null) And TicketDetails.ItemTypeId = " & itemTypeId & " And Tickets.TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"
            ' Rewrites the CDbl product written above into Convert(Float,...) so SQL Server
            ' multiplies in floating point. The search text must stay identical to the text in the
            ' first Select line, or the CDbl form reaches the server unchanged.
            strSql = strSql.Replace("CDbl([Quantity])*CDbl([Price])", "Convert(Float,[Quantity])*Convert(Float,[Price])")

            ' When includeArchivedOrders is True, the archived condition is cut out, so archived
            ' and unarchived tickets both count. When it is False, only tickets with Archived <> 0
            ' count. The pattern includes the trailing "And ", so editing the Where text above can
            ' silently stop this removal.
            If includeArchivedOrders Then strSql = Replace(strSql, "Tickets.Archived <> 0 And ", "")
            ' CleanSql runs after every text edit, so it sees the final query.
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlCommand(strSql, cn)

            Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

            ' A Sum without Group By returns exactly one row, so this loop runs once. An empty
            ' range yields DBNull in that row, which becomes 0.0.
            Do While Await reader.ReadAsync()
                If reader(0) IsNot DBNull.Value Then
                    ' FormatCurrency rounds the sum to the currency's decimal places, and the
                    ' resulting string is converted back to Double on assignment. For example,
                    ' 12.3456 is stored as 12.35.
                    dSalesTotal = FormatCurrency(reader(0))
                Else
                    dSalesTotal = 0.0
                End If
            Loop

            reader.Close()
            cn.Close()
            reader = Nothing
            cn = Nothing

            Return dSalesTotal
        Catch ex As Exception
            ' Any failure, including a bad query or a failed connection, closes the connection if
            ' it was created, logs the error and returns 0.0.
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetItemSalesTotal")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' This returns the total amount for a sales tax from all the tickets regardless of if the tickets have
    ''' been settled. This makes this function similar to the end of day report
    ''' </summary>
    ''' <param name="lSalesTaxId">integer, identifies the sales tax, 1 to 11 </param>
    ''' <param name="dtStartBusinessDay">The start of the business day range</param>
    ''' <param name="dtEndBusinessDay">The end of the business day range</param>
    ''' <returns>Double, the sales tax total</returns>
    Public Shared Async Function GetSalesTaxTotal(lSalesTaxId As Integer, dtStartBusinessDay As Date,
                                                  dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dSalesTaxTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            'First get the total tax collected based on sales tax id
            strSql = "SELECT Sum(Tax" & lSalesTaxId & ") As TotalTax From Tickets Where Tickets.Archived <> 0 And Tickets.Void = 0 And "
            ' The summed column is chosen by concatenating lSalesTaxId, so 4 sums Tax4. An id with
            ' no matching TaxN column on Tickets makes the query fail, and the method then returns
            ' 0.0 through the Catch. There is no Settled condition, unlike GetItemSalesTotal.
            strSql &= "Tickets.TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"

            ' The same archived switch as the item sales total: True removes the condition, False
            ' keeps only archived tickets.
            If includeArchivedOrders Then strSql = Replace(strSql, "Tickets.Archived <> 0 And ", "")
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)

            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                ' A range with no tickets gives one DBNull row and a result of 0.0.
                If rdr(0) IsNot DBNull.Value Then
                    dSalesTaxTotal = FormatCurrency(rdr(0))
                Else
                    dSalesTaxTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dSalesTaxTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetSalesTaxTotal")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Sums the Discount column of non-void tickets in the range, whether settled or not. It
    ''' applies the same archived switch, rounding and error handling as the tax total.
    ''' </summary>
    Public Shared Async Function GetDiscountTotal(dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dDiscountTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            strSql = "SELECT Sum([Discount]) As TotalDiscount From Tickets Where Tickets.Archived <> 0 And Tickets.Void = 0 And "
            strSql &= "Tickets.TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"

            ' The pattern carries the "Tickets." prefix because the Where clause above qualifies
            ' its columns that way.
            If includeArchivedOrders Then strSql = Replace(strSql, "Tickets.Archived <> 0 And ", "")
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dDiscountTotal = FormatCurrency(rdr(0))
                Else
                    dDiscountTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dDiscountTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetDiscountTotal")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Sums PaidOutAmount from PaidOutTransactions over non-void rows in the range. This table is
    ''' queried alone, so its column names are unqualified.
    ''' </summary>
    Public Shared Async Function GetPaidOutTotal(dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dPaidOutTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            strSql = "SELECT Sum([PaidOutAmount]) As PaidOutAmnt From PaidOutTransactions "
            strSql &= "Where Archived <> 0 And Void = 0 And "
            strSql &= "TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"

            ' The pattern has no table prefix, matching the unqualified Where text above. Adding a
            ' prefix there without changing it here would keep the archived filter in every case.
            If includeArchivedOrders Then strSql = Replace(strSql, "Archived <> 0 And ", "")
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dPaidOutTotal = FormatCurrency(rdr(0))
                Else
                    dPaidOutTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dPaidOutTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetPaidOutTotal")
            Return 0.0
        End Try
    End Function
    ''' <summary>
    ''' Reads TicketDetails alone, with no Tickets join, so lines from void, unsettled or removed
    ''' tickets are summed along with the rest.
    ''' </summary>
    Public Shared Async Function GetMenuCategorySalesTotal(lItemTypeId As Integer) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dSalesTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            ' No date range or archive filter applies. Sum returns one row, which is DBNull when
            ' no row matches and gives 0.0.
            strSql = "Select Sum(Convert(Float,[Quantity])*Convert(Float,[Price])) As TotalSales from TicketDetails Where ItemTypeId = " & lItemTypeId
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dSalesTotal = FormatCurrency(rdr(0))
                Else
                    dSalesTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dSalesTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetMenuCategorySalesTotal")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Builds exactly the same query as GetMenuCategorySalesTotal, so both return the same value
    ''' for the same id. Only the error-log label differs.
    ''' </summary>
    Public Shared Async Function GetBarCategorySalesTotal(lItemTypeId As Integer) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dSalesTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            ' Sum over every TicketDetails row with this ItemTypeId, converted to float. For
            ' example, 3 at 2.00 plus 1 at 5.00 gives 11.0.
            strSql = "Select Sum(Convert(Float,[Quantity])*Convert(Float,[Price])) As TotalSales from TicketDetails Where ItemTypeId = " & lItemTypeId
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dSalesTotal = FormatCurrency(rdr(0))
                Else
                    dSalesTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dSalesTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetBarCategorySalesTotal")
            Return 0.0
        End Try
    End Function
    ''' <summary>
    ''' Gets the cash total of the different types of payments: cash, credit card, coupon, exact change for the start and end range.
    ''' </summary>
    ''' <param name="lPaymentTypeId">Integer variable used to identify the payment type, 1 to 10</param>
    ''' <param name="dtStartBusinessDay">The start of the business day range</param>
    ''' <param name="dtEndBusinessDay">The end of the business day range</param>
    ''' <returns>Double</returns>
    Public Shared Async Function GetPaymentTotals(lPaymentTypeId As Integer, dtStartBusinessDay As Date,
                                                  dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)

        ' Sums Amount over non-void Transactions rows whose TransactionTypeId equals
        ' lPaymentTypeId and whose TimeDateStamp falls in the range.
        Dim cn As SqlConnection = Nothing
        Try
            Dim dPaymentTotal As Double = 0.0

            Dim strSql As String       'holds the sql query
            strSql = "SELECT Sum([Amount]) AS PaymentTotal FROM Transactions"
            strSql &= " WHERE Archived <> 0 And Void = 0 And TransactionTypeId = " & lPaymentTypeId
            strSql &= " And TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"

            ' The unprefixed pattern matches the Where text built above. True includes both
            ' archived and unarchived transactions.
            If includeArchivedOrders Then strSql = Replace(strSql, "Archived <> 0 And ", "")
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dPaymentTotal = FormatCurrency(rdr(0))
                Else
                    dPaymentTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dPaymentTotal
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetPaymentTotals")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Card payments are Transactions rows of type 2 or 18, with the card kind stored in
    ''' BankCheckNumber.
    ''' </summary>
    Public Shared Async Function GetCreditCardPaymentTotals(ccTypeId As Integer, dtStartBusinessDay As Date, dtEndBusinessDay As Date, includeArchivedOrders As Boolean) As Task(Of Double)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dPaymentTotal As Double = 0.0
            Dim strSql As String       'holds the sql query
            ' Any ccTypeId other than 5 matches BankCheckNumber exactly, so 3 counts only rows
            ' holding 3. The value 5 is a catch-all for every number except 1 to 4, so rows
            ' holding 0, 5 or 7 all count under 5. Rows with a NULL BankCheckNumber fail the <>
            ' comparisons and count under no id.
            If ccTypeId <> 5 Then
                strSql = "SELECT Sum([Amount]) AS PaymentTotal FROM Transactions WHERE Archived <> 0 And Void = 0 And (TransactionTypeId = 2 or TransactionTypeId = 18) And BankCheckNumber = " & ccTypeId
            Else
                strSql = "SELECT Sum([Amount]) AS PaymentTotal FROM Transactions WHERE Archived <> 0 And Void = 0 And (TransactionTypeId = 2 or TransactionTypeId = 18) And "
                strSql &= "BankCheckNumber <> 1 And BankCheckNumber <> 2 And BankCheckNumber <> 3 And BankCheckNumber <> 4"
            End If
            strSql &= " And TimeDateStamp Between #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtStartBusinessDay)
            strSql &= "# And #"
            strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtEndBusinessDay)
            strSql &= "#"

            ' Both branches contain the archived text exactly once, so one Replace covers either
            ' query.
            If includeArchivedOrders Then strSql = Replace(strSql, "Archived <> 0 And ", "")
            strSql = DatabaseRoutines.CleanSql(strSql)

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)

            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    dPaymentTotal = FormatCurrency(rdr(0))
                Else
                    dPaymentTotal = 0.0
                End If
            Loop

            rdr.Close()
            cn.Close()

            Return dPaymentTotal

        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "GetCreditCardPaymentTotals")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns BusinessDayStart from the QBUpdateLog row with StatusCode 0 that has the highest
    ''' QBUpdateLogId. A fixed default date is returned when there is no such row, when the value is
    ''' NULL, or on error.
    ''' </summary>
    Public Shared Async Function QbMostRecentUpdateBusinessDay() As Task(Of Date)
        Dim cn As SqlConnection = Nothing
        Try
            Dim dtMostRecentBusinessDay As Date = New DateTime(2025, 1, 1)

            Dim strSql As String
            ' The order is by log id, not by BusinessDayStart. A later-inserted row for an earlier
            ' day therefore wins.
            strSql = "SELECT Top 1 BusinessDayStart From QBUpdateLog Where StatusCode = 0 Order By QBUpdateLogId Desc"

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()

            Do While Await rdr.ReadAsync()
                If rdr(0) IsNot DBNull.Value Then
                    ' The value is converted implicitly from the column to Date.
                    dtMostRecentBusinessDay = rdr(0)
                Else
                    dtMostRecentBusinessDay = New DateTime(2025, 1, 1)
                End If
            Loop

            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing

            Return dtMostRecentBusinessDay
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "QbMostRecentUpdateBusinessDay")
            Return New Date(2025, 1, 1)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the display alias of one tax group from the TaxRateId 1 row of Taxes.
    ''' </summary>
    Public Shared Async Function QbGetWelsanexTaxNameValue(taxGroupId As Integer) As Task(Of String)
        Dim cn As SqlConnection = Nothing
        Try
            ' Stays empty when Taxes has no TaxRateId 1 row, because the loop body never runs.
            Dim nameValue = ""

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            ' Column names are built from taxGroupId, so 3 reads Tax3Alias and Tax3Value. A group
            ' with no such columns makes the query fail and falls to the Catch text.
            Dim cmd As New SqlCommand("Select Tax" & taxGroupId & "Alias, Tax" & taxGroupId & "Value from Taxes Where TaxRateId = 1", cn)
            Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
            Do Until Await reader.ReadAsync = False
                ' The alias is used only when both the alias and the value are non-null. Otherwise
                ' a generated name is used, so group 3 becomes "Sales Tax Group 3".
                If reader(0) IsNot DBNull.Value And reader(1) IsNot DBNull.Value Then
                    nameValue = reader(0)
                Else
                    nameValue = "Sales Tax Group " & taxGroupId
                End If
            Loop
            reader.Close()
            cn.Close()

            Return nameValue
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "QbGetWelsanexTaxNameValue")
            Return "Sales Tax Group " & taxGroupId
        End Try
    End Function

    ''' <summary>
    ''' Lists finished shifts that started within one business day, with the employee's full name
    ''' and the permission worked. Rows are ordered by permission, then by last name.
    ''' </summary>
    Public Shared Async Function QbFillTimeSheet(dtBusinessDay As Date) As Task(Of IEnumerable(Of QbTimeSheet))
        Dim timeSheets As New List(Of QbTimeSheet)
        'Salutation, First, Middle, Last, Job, Hours
        Dim strSql As String
        strSql = "Select Users.Salutation, Users.FirstName, Users.MiddleName, Users.LastName, Permissions.Permission, TimeSheet.ShiftStart, TimeSheet.ShiftEnd "
        strSql &= "From Permissions Inner Join (Users Inner Join TimeSheet On Users.UserId = TimeSheet.UserId) On Permissions.PermissionId = TimeSheet.PermissionId "
        ' Both bounds come from the same business day. Rows with a NULL ShiftEnd are skipped, so
        ' open shifts never appear.
        strSql &= "Where TimeSheet.ShiftEnd Is Not Null And TimeSheet.ShiftStart Between #"
        strSql &= Await QuickBooksDateTimeHelpers.CalculateStartTime(dtBusinessDay)
        strSql &= "# And #"
        strSql &= Await QuickBooksDateTimeHelpers.CalculateEndTime(dtBusinessDay)
        strSql &= "# "
        strSql &= "Order By Permission, Users.LastName"
        strSql = DatabaseRoutines.CleanSql(strSql)

        Dim cn As SqlConnection = Nothing
        ' The query is built before the Try, so an exception from the time helpers or CleanSql
        ' reaches the caller instead of being logged.
        Try
            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
            Dim first = ""
            Dim middle = ""
            Dim last = ""
            Do While Await rdr.ReadAsync
                ' Each name part falls back to an empty string on NULL and is reset on every row,
                ' so no part carries over from the previous employee.
                If DbHelpers.IsDBNullStd(rdr("FirstName")) = False Then
                    first = rdr("FirstName")
                Else
                    first = ""
                End If
                If DbHelpers.IsDBNullStd(rdr("LastName")) = False Then
                    last = rdr("LastName")
                Else
                    last = ""
                End If
                If DbHelpers.IsDBNullStd(rdr("MiddleName")) = False Then
                    middle = rdr("MiddleName")
                Else
                    middle = ""
                End If
                ' Doubled spaces left by a missing middle name are collapsed: "Ann", "", "Lee"
                ' gives "Ann Lee". Columns 4 to 6 are read by position and must stay in the
                ' Select order. ShiftStart and ShiftEnd keep both the date and the time.
                timeSheets.Add(New QbTimeSheet With
                    {
                    .FullName = Trim(Replace(first & " " & middle & " " & last, "  ", " ")),
                    .PermissionName = rdr(4),
                    .ShiftStart = CDate(rdr(5)),
                    .ShiftEnd = CDate(rdr(6))
                    })
            Loop
            rdr.Close()
            cn.Close()
            rdr = Nothing
            cn = Nothing
            Return timeSheets
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "QbFillTimeSheet")
            Return New List(Of QbTimeSheet)
        End Try
    End Function

    ''' <summary>
    ''' Returns up to recordCount QBUpdateLog rows, newest log id first. For example, (10, 2) gives
    ''' at most 10 rows with a non-zero StatusCode.
    ''' </summary>
    Public Shared Async Function QbUpdateLogList(recordCount As Integer, statusCode As Integer) As Task(Of IEnumerable(Of QBUpdateLog))
        Dim cn As SqlConnection = Nothing
        Try
            Dim updateLogList As New List(Of QBUpdateLog)
            Dim strSql As String
            ' recordCount is concatenated into Top, so it must be a positive whole number for the
            ' query to run.
            strSql = "Select Top " & recordCount & " BusinessDayStart, BusinessDayEnd, QBReceiptId, StatusCode, StatusDescription, TimeDateStamp, QBUpdateLogId, TxnId From QBUpdateLog "
            ' statusCode 1 keeps only StatusCode 0 rows, and 2 keeps only non-zero rows. Any other
            ' value adds no Where clause and returns all statuses.
            Select Case statusCode
                Case 1
                    strSql &= "Where StatusCode = 0 "
                Case 2
                    strSql &= "Where StatusCode <> 0 "
            End Select
            strSql &= "Order By QBUpdateLogId Desc"

            cn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd As New SqlCommand(strSql, cn)
            Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
            ' Each column is assigned by implicit conversion. A value that cannot convert ends the
            ' read, and the Catch then returns an empty list.
            Do While Await rdr.ReadAsync
                updateLogList.Add(New QBUpdateLog With
                    {
                        .BusinessDayStart = rdr("BusinessDayStart"),
                        .BusinessDayEnd = rdr("BusinessDayEnd"),
                        .QBReceiptId = rdr("QBReceiptId"),
                        .StatusCode = rdr("statusCode"),
                        .StatusDescription = rdr("StatusDescription"),
                        .TimeDateStamp = rdr("TimeDateStamp"),
                        .QBUpdateLogId = rdr("QBUpdateLogId"),
                        .TxnId = rdr("TxnId")
                    })
            Loop
            rdr.Close()
            cn.Close()
            Return updateLogList
        Catch ex As Exception
            If cn IsNot Nothing Then cn.Close()
            ErrorLog.WriteErrorLog(ex, "QbUpdateLogList")
            Return New List(Of QBUpdateLog)
        End Try
    End Function

    ''' <summary>
    ''' Inserts the receipt through Entity Framework and returns its Id. It returns 0 when saving
    ''' fails.
    ''' </summary>
    Public Shared Async Function SaveQuickBooksSalesReceipt(quickBooksSalesReceipt As QuickBooksSalesReceipt) As Task(Of Integer)
        Try
            Using context As New AppDBContext
                context.QuickBooksSalesReceipts.Add(quickBooksSalesReceipt)
                Await context.SaveChangesAsync
                ' The Id is read after SaveChangesAsync, so a key generated by the store is
                ' already filled in.
                Return quickBooksSalesReceipt.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveQuickBooksSalesReceipt")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns every saved receipt, highest Id first.
    ''' </summary>
    Public Shared Async Function GetQuickBooksSalesReceipts() As Task(Of IEnumerable(Of QuickBooksSalesReceipt))
        Try
            Using context As New AppDBContext
                Return Await (From sr In context.QuickBooksSalesReceipts Order By sr.Id Descending).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetQuickBooksSalesReceipts")
            ' On error this returns Nothing rather than an empty list, so callers must check for
            ' Nothing.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gets the most recent date of when the last receipt was processed by QuickBooks Sync.
    ''' This is to insure that the same receipts are not processed weekly to QuickBooks Online.
    ''' </summary>
    ''' <returns>Date</returns>
    Public Shared Async Function QuickBooksOnlineLastUpdate() As Task(Of Date)
        ' A fixed default date, returned when the table is empty, when TimeStamp is NULL, or when
        ' the query fails.
        Dim dtLastUpdate As New Date(2025, 1, 1, 0, 0, 0)

        Try
            ' The row with the highest Id supplies the timestamp, not the latest TimeStamp value.
            Dim strSql As String = "SELECT Top 1 TimeStamp From QuickBooksSalesReceipts Order By Id Desc"
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Await cn.OpenAsync()
                Using cmd As New SqlCommand(strSql, cn)
                    Using readr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        If readr IsNot Nothing Then
                            ' HasRows guards the loop, so an empty table leaves the default in
                            ' place.
                            If readr.HasRows Then
                                Do While Await readr.ReadAsync
                                    ' The column passes through DbHelpers.DateOrDefault with the
                                    ' same fixed default, then CDate.
                                    dtLastUpdate = CDate(DbHelpers.DateOrDefault(readr("TimeStamp"), New Date(2025, 1, 1, 0, 0, 0)))
                                Loop
                            End If
                        End If
                    End Using
                End Using
            End Using

            Return dtLastUpdate
        Catch ex As Exception
            ' The Using blocks have already closed the reader and connection by this point, so
            ' only logging and the default return remain.
            ErrorLog.WriteErrorLog(ex, "QuickBooksOnlineLastUpdate")

            Return New Date(2025, 1, 1, 0, 0, 0)
        End Try
    End Function
End Class
