' Builds two plain-text subreports for the manager end-of-day report, one for pre-tax item
' discounts and one for line-item discounts, each listing every discounted ticket detail line
' followed by a grand total. Both functions run the same pattern: compose a SQL query over the
' joined Tickets and TicketDetails tables, read the rows in ticket order, look up the cashier for
' each row, and append formatted lines through MiniReportFormat. Headings and labels come from
' _translations, so the text follows the current language. Each function returns an empty string
' when nothing matches or when any step throws.
Imports LormeTia
Imports PosExtensions.Manager.EndOfDay
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    ''' <summary>
    ''' Returns the pre-tax item discount subreport; includeScheduledOrders decides whether
    ''' unsettled delayed orders are counted.
    ''' </summary>
    Private Shared Async Function ItemDiscountsPreTaxDetailsReport(includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim sql As String = String.Empty
            Dim returnstr As String = String.Empty
            Dim currentamount As Double = 0D
            Dim currentusername As String = String.Empty
            Dim cashier As LormeTia.User
            ' This label is fetched before the query runs, so it is requested even when no rows
            ' come back and the result is empty.
            Dim labelid As String = Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "ORDER")

            sql = "Select TicketDetails.PreTaxDiscountAmount As TotalAmount, TicketDetails.PreTaxDiscountName, Tickets.UserId, Tickets.TicketId, TicketDetails.ItemName, TicketDetails.Quantity, TicketDetails.Price "
            sql = sql & "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketId "
            sql = sql & "Where Tickets.Void=0 And Tickets.Archived=0 And TicketDetails.PreTaxDiscountAmount>0 "
            ' Without scheduled orders, a delayed ticket counts only once it is settled, while
            ' tickets that are not delayed always count.
            If Not includeScheduledOrders Then
                sql = sql & " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            ' Ordering by ticket keeps all lines of one order together in the printed list.
            sql = sql & "Order By TicketDetails.TicketId"

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)
                    Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                        ' With no rows, no header or total is written and the function returns an
                        ' empty string, so the subreport is left out of the report.
                        If rdr.HasRows Then
                            returnstr &= Environment.NewLine & _
                                                                       MiniReportFormat.SubreportHeader(Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "PRETAX ITEM DISCOUNT DETAILS")) _
                                                                       & Environment.NewLine
                            ' Each row produces three lines (order number with cashier, item with
                            ' quantity and price, discount name with amount) and then a blank
                            ' line.
                            While Await rdr.ReadAsync
                                Dim discountamount As Double = Convert.ToDouble(rdr.Item("TotalAmount"))
                                ' The cashier lookup is awaited once per row, even when
                                ' consecutive rows belong to the same ticket, and the name is
                                ' printed surname first.
                                cashier = Await _userAndPermissionsClasses.UserById(rdr.Item("UserId"))
                                currentusername = cashier.LastName & " " & cashier.FirstName
                                ' Running total for the footer; for example, rows discounted by
                                ' 1.50 and 2.25 give a footer of 3.75.
                                currentamount = currentamount + discountamount
                                '------ the order #
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & labelid & " #" & rdr.Item("TicketId"), currentusername) & Environment.NewLine
                                '------ the item name
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & rdr.Item("ItemName") & " " & "(" & rdr.Item("Quantity") & ")", Microsoft.VisualBasic.Strings.FormatCurrency(rdr.Item("Price"), -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & Environment.NewLine
                                '------ the discount name
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & Convert.ToString(rdr.Item("PreTaxDiscountName")), Microsoft.VisualBasic.Strings.FormatCurrency(discountamount, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & Environment.NewLine
                                returnstr = returnstr & Environment.NewLine
                            End While
                            ' The rule line and then the total are right-aligned under the amount
                            ' column; FormatCurrency with -1 digits uses the regional default for
                            ' decimals and symbol.
                            returnstr = returnstr & MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & ControlChars.Cr
                            returnstr = returnstr & MiniReportFormat.ExpandLineRpt(String.Empty, Microsoft.VisualBasic.Strings.FormatCurrency(currentamount, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                            returnstr = returnstr & Environment.NewLine
                        End If
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                        Return returnstr
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, including a query or lookup error, is logged, and an empty subreport is
            ' returned so the rest of the report can still be built.
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the line-item discount subreport with the same layout, filtering and failure
    ''' handling as the pre-tax version, but labels each discount by its type instead of a stored
    ''' name.
    ''' </summary>
    Private Shared Async Function ItemDiscountsLineItemDetailsReport(includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim sql As String = String.Empty
            Dim returnstr As String = String.Empty
            Dim currentamount As Double = 0D
            Dim currentusername As String = String.Empty
            Dim cashier As LormeTia.User
            Dim discountname As String
            Dim labelid As String
            Dim discountlabel As String
            Dim discounttypelabel As Object
            Dim discountamount As Double
            Dim labeldiscount As String
            Dim labelpercent As String

            sql = "Select TicketDetails.LineItemDiscountAmount, TicketDetails.LineItemDiscountValue, "
            sql = sql & "TicketDetails.LineItemDiscountType, Tickets.UserId, Tickets.TicketId, TicketDetails.ItemName, TicketDetails.Quantity, TicketDetails.Price "
            sql = sql & "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketId "
            ' Only detail lines with a positive line-item discount amount are included.
            sql = sql & "Where (Tickets.Void=0) And (Tickets.Archived=0) And (TicketDetails.LineItemDiscountAmount>0) "
            If Not includeScheduledOrders Then
                sql = sql & " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            sql = sql & "Order By TicketDetails.TicketId"

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)
                    Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                        ' The translated labels are built only when there is something to print,
                        ' which avoids translation calls for an empty subreport.
                        If rdr.HasRows Then
                            discountlabel = Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "DISCOUNT")
                            labelid = Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "ORDER")
                            ' Both labels append the translated word for discount, for example the
                            ' fixed label followed by the discount label.
                            labeldiscount = Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "FIXED") & " " & discountlabel
                            labelpercent = Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "PERCENT") & " " & discountlabel
                            returnstr &= Environment.NewLine & _
                                                                       MiniReportFormat.SubreportHeader(Await _translations.TranStr(LormeTia.Enums.eScreenID.Screen75, "LINE ITEM DISCOUNT DETAILS")) _
                                                                       & Environment.NewLine
                            While Await rdr.ReadAsync
                                discountamount = Convert.ToDouble(rdr.Item("LineItemDiscountAmount"))
                                discounttypelabel = rdr.Item("LineItemDiscountType")
                                cashier = Await _userAndPermissionsClasses.UserById(rdr.Item("UserId"))
                                currentusername = cashier.LastName & " " & cashier.FirstName
                                ' A type of 0 selects the fixed-discount label, and any other
                                ' value selects the percent label.
                                discountname = If(discounttypelabel = 0, labeldiscount, labelpercent)
                                ' The amount added and printed is the computed discount amount, so
                                ' percent discounts are totalled in currency as well.
                                currentamount = currentamount + discountamount
                                '------ the order #
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & labelid & " #" & rdr.Item("TicketId"), currentusername) & Environment.NewLine
                                '------ the item name
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & rdr.Item("ItemName") & " " & "(" & rdr.Item("Quantity") & ")", Microsoft.VisualBasic.Strings.FormatCurrency(rdr.Item("Price"), -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & Environment.NewLine
                                '------ the discount name
                                returnstr = returnstr & MiniReportFormat.ExpandLineRpt("   " & discountname, Microsoft.VisualBasic.Strings.FormatCurrency((discountamount), -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & Environment.NewLine
                                returnstr = returnstr & Environment.NewLine
                            End While
                            returnstr = returnstr & MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & Environment.NewLine
                            returnstr = returnstr & MiniReportFormat.ExpandLineRpt(String.Empty, Microsoft.VisualBasic.Strings.FormatCurrency(currentamount, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
                            returnstr = returnstr & Environment.NewLine
                        End If
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                        ' Reached both after the loop and when there are no rows, so callers
                        ' receive either the full subreport or an empty string.
                        Return returnstr
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The same fallback as the pre-tax report: the error is logged and an empty subreport
            ' is returned.
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
