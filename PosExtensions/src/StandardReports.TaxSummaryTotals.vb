' Builds a tax summary for a date range by running six aggregate queries against the sales
' database and filling one TaxSummaryTotalsInfo from their results. Each query gets its own
' connection, command and reader, is bound to the same start and end dates, and is closed before
' the next one opens. The first query, over Tickets, gives the ticket totals and the derived total
' sales. The next four sum TicketDetails prices by item type, and the last sums gift card
' redemptions from Transactions. Any exception is logged and the whole result becomes Nothing, so
' callers get either every total or none.
Imports PosExtensions.Common
Imports PosExtensions.Common.DbHelpers
Imports LormeTia.Info
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common.WebForms
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports LormeTia.OrderingInfo
Imports System.Text.Json
Imports PosExtensions.OrderingInfoExtensions
Imports PosExtensions.ErrorHandler


Partial Public Class StandardReports

#Region " Tax Summary "

    ''' <summary>
    ''' VatTax decides whether tax is added into total sales and which subtotal caption is used; the
    ''' text arguments are only captions copied into the result and never reach the queries.
    ''' </summary>
    Public Shared Async Function TaxSummaryTotals(strStartDateUS As String, strEndDateUS As String,
                                                  VatTax As Boolean,
                                                  SubtotalText As String,
                                                  TaxTotalText As String,
                                                  GratuitiesText As String,
                                                  SurchargesText As String,
                                                  DeliveryChargesText As String,
                                                  SubtotalIncludingTaxText As String,
                                                  SubtotalWithoutTaxText As String) As Task(Of TaxSummaryTotalsInfo)
        ' Declared outside the Try so the Catch block can close whichever reader and connection
        ' were open when a query failed; each later query reuses these same variables.
        Dim cnSales As SqlConnection = Nothing
        Dim dtrReader As SqlDataReader = Nothing
        Try
            Dim strSql As String = ""
            Dim objTaxSummaryTotals As New TaxSummaryTotalsInfo
            Dim mTaxSummaryTotals = objTaxSummaryTotals
            'Get the ticket totals.
            ' An aggregate with no GROUP BY always returns one row, even when no tickets match.
            ' The sums then come back as DBNull, which the reads below turn into 0.
            strSql = "SELECT Sum(Tax1+Tax2+Tax3) AS TaxTotal, Sum(BarTaxInc1+BarTaxInc2+BarTaxInc3) AS BarTaxTotal, Sum(DeliveryCharge) As DeliveryChargesTotal, "
            strSql &= "Sum(GratuityAmount) As GratuityTotal, Sum([Subtotal]) AS TotalSubtotal, Sum(SurchargeAmount) As SurchargeTotal, Max(Subtotal) As OrderMaximum, "
            strSql &= "Min(Subtotal) As OrderMinimum, Count(TicketId) As OrderCount, Sum(Guests) as GuestCount, Sum(Discount) As DiscountTotal "
            ' Between includes both end points, so a ticket stamped exactly at the end value is
            ' counted.
            strSql &= "From Tickets WHERE (Void =0) And (Tickets.TimeDateStamp Between @StartDate And @EndDate) "
            If VatTax Then strSql = strSql.Replace("Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]) AS TotalSales", "Sum([Subtotal]) AS TotalSales")
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            Dim cmdSales As New SqlCommand(strSql, cnSales)
            ' The incoming date strings may be written as quoted SQL literals; DateLiteralValue
            ' strips that wrapping and the plain text is sent as a parameter for SQL Server to
            ' convert.
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync()
                mTaxSummaryTotals.OrderCount = IntOrDefault(dtrReader("OrderCount"), 0)
                mTaxSummaryTotals.GuestCount = IntOrDefault(dtrReader("GuestCount"), 0)
                mTaxSummaryTotals.DiscountTotal = DoubleOrDefault(dtrReader("DiscountTotal"), 0)
                mTaxSummaryTotals.GratuitiesTotal = DoubleOrDefault(dtrReader("GratuityTotal"), 0)
                mTaxSummaryTotals.SurchargeTotal = DoubleOrDefault(dtrReader("SurchargeTotal"), 0)
                mTaxSummaryTotals.DeliveryChargesTotal = DoubleOrDefault(dtrReader("DeliveryChargesTotal"), 0)
                mTaxSummaryTotals.OrderMaximum = DoubleOrDefault(dtrReader("OrderMaximum"), 0)
                mTaxSummaryTotals.OrderMinimum = DoubleOrDefault(dtrReader("OrderMinimum"), 0)
                mTaxSummaryTotals.TaxTotal = DoubleOrDefault(dtrReader("TaxTotal"), 0)
                mTaxSummaryTotals.BarTaxTotal = DoubleOrDefault(dtrReader("BarTaxTotal"), 0)
                Dim dblTotalSubtotal As Double = DoubleOrDefault(dtrReader("TotalSubtotal"), 0)
                ' Tax is added only when VatTax is false: subtotal 100, tax 8, gratuities 10,
                ' surcharges 2 and delivery 5 give 125 without VAT and 117 with it.
                mTaxSummaryTotals.TotalSales = dblTotalSubtotal + If(Not VatTax, mTaxSummaryTotals.TaxTotal, 0) + mTaxSummaryTotals.GratuitiesTotal + mTaxSummaryTotals.SurchargeTotal + mTaxSummaryTotals.DeliveryChargesTotal
                ' The description joins the five caption texts with "+" in the same order as the
                ' terms of the sum above.
                mTaxSummaryTotals.TotalSalesSummaryDescription = SubtotalText
                mTaxSummaryTotals.TotalSalesSummaryDescription += "+" & TaxTotalText
                mTaxSummaryTotals.TotalSalesSummaryDescription += "+" & GratuitiesText
                mTaxSummaryTotals.TotalSalesSummaryDescription += "+" & SurchargesText
                mTaxSummaryTotals.TotalSalesSummaryDescription += "+" & DeliveryChargesText
                ' Subtotal repeats the TotalSubtotal value already read for the sum.
                mTaxSummaryTotals.Subtotal = DoubleOrDefault(dtrReader("TotalSubtotal"), 0)
                mTaxSummaryTotals.SubtotalSummaryDescription = If(VatTax, SubtotalIncludingTaxText, SubtotalWithoutTaxText)
            End While
            ' All three objects are released before the next query builds a fresh connection on
            ' the same variables.
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            'Get total sales details for additional gift cards sold record (Item Type 7).
            strSql = "SELECT Sum(TicketDetails.[Price]) AS GiftCardsSoldTotal, Sum(TicketDetails.[Quantity]) as GiftCardsSoldCount "
            strSql &= "FROM Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            ' Only the ticket's void flag is checked; detail lines are not filtered by any void
            ' flag of their own.
            strSql &= "WHERE (Tickets.Void =0) And (TicketDetails.ItemTypeId=7) "
            strSql &= "And (Tickets.TimeDateStamp Between @StartDate And @EndDate) "
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            cmdSales = New SqlCommand(strSql, cnSales)
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync
                mTaxSummaryTotals.GiftCardsSoldTotal = DoubleOrDefault(dtrReader("GiftCardsSoldTotal"), 0)
                mTaxSummaryTotals.GiftCardsSoldCount = IntOrDefault(dtrReader("GiftCardsSoldCount"), 0)
            End While
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            'Get total sales for take out containers (Item Type 15)
            strSql = "SELECT Sum(TicketDetails.[Price]) AS TakeOutContainersTotal "
            strSql &= "FROM Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            strSql &= "WHERE (Tickets.Void =0) And (TicketDetails.ItemTypeId=15) "
            strSql &= "And (Tickets.TimeDateStamp Between @StartDate And @EndDate) "
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            cmdSales = New SqlCommand(strSql, cnSales)
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync
                ' The alias differs from this name only in case; SqlDataReader falls back to a
                ' case-insensitive column lookup when no exact match exists.
                mTaxSummaryTotals.TakeoutContainersTotal = DoubleOrDefault(dtrReader("TakeoutContainersTotal"), 0)
            End While
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            'Get total sales for customer account payments (Item Type 17)
            strSql = "SELECT Sum(TicketDetails.[Price]) AS CustomerAccountPaymentsTotal "
            strSql &= "FROM Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            strSql &= "WHERE (Tickets.Void =0) And (TicketDetails.ItemTypeId=17) "
            strSql &= "And (Tickets.TimeDateStamp Between @StartDate And @EndDate) "
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            cmdSales = New SqlCommand(strSql, cnSales)
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync
                mTaxSummaryTotals.CustomerAccountPaymentsTotal = DoubleOrDefault(dtrReader("CustomerAccountPaymentsTotal"), 0)
            End While
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            'Get total sales for bottle deposits (Item Type 18)
            strSql = "SELECT Sum(TicketDetails.[Price]) AS BottleDepositsTotal "
            strSql &= "FROM Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            strSql &= "WHERE (Tickets.Void =0) And (TicketDetails.ItemTypeId=18) "
            strSql &= "And (Tickets.TimeDateStamp Between @StartDate And @EndDate) "
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            cmdSales = New SqlCommand(strSql, cnSales)
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync
                mTaxSummaryTotals.BottleDepositsTotal = DoubleOrDefault(dtrReader("BottleDepositsTotal"), 0)
            End While
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            'Get total paid by gift cards redeemed.
            strSql = "SELECT Sum(Transactions.Amount) AS GiftCardsRedeemedTotal FROM Transactions "
            strSql &= "Where (Transactions.TransactionTypeId=4) And (Transactions.Void=0) "
            strSql &= "And (Transactions.TimeDateStamp Between @StartDate And @EndDate) "
            cnSales = New SqlConnection(ConnectionString.ConnString(False))
            cnSales.Open()
            cmdSales = New SqlCommand(strSql, cnSales)
            cmdSales.Parameters.AddWithValue("@StartDate", DateLiteralValue(strStartDateUS))
            cmdSales.Parameters.AddWithValue("@EndDate", DateLiteralValue(strEndDateUS))
            dtrReader = Await cmdSales.ExecuteReaderAsync
            While Await dtrReader.ReadAsync
                mTaxSummaryTotals.GiftCardsRedeemedTotal = DoubleOrDefault(dtrReader("GiftCardsRedeemedTotal"), 0)
            End While
            cmdSales.Dispose()
            dtrReader.Close()
            cnSales.Close()
            cnSales.Dispose()
            ' Reached only when all six queries have run without error.
            Return objTaxSummaryTotals
        Catch ex As Exception
            ' A failure in any query ends here; totals gathered so far are dropped and Nothing is
            ' returned, so callers must check for it.
            ErrorLog.WriteErrorLog(ex)
            ' Only the reader and connection are cleaned up here; either may still be Nothing if
            ' the failure came before it was created.
            If dtrReader IsNot Nothing Then dtrReader.Close()
            If cnSales IsNot Nothing Then cnSales.Dispose()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a value that may be written as a quoted SQL literal back into its plain text so it can
    ''' be sent as a parameter.
    ''' </summary>
    Private Shared Function DateLiteralValue(strDate As String) As String
        ' Nothing becomes an empty string and surrounding spaces are dropped before the quote
        ' check.
        Dim strValue As String = If(strDate, "").Trim()
        ' The length test keeps a lone quote from counting as both the opening and the closing
        ' quote.
        If strValue.Length >= 2 AndAlso strValue.StartsWith("'") AndAlso strValue.EndsWith("'") Then
            ' Removes one outer pair and turns each doubled quote into a single one, so 'a''b'
            ' becomes a'b.
            strValue = strValue.Substring(1, strValue.Length - 2).Replace("''", "'")
        End If
        Return strValue
    End Function

#End Region

End Class
