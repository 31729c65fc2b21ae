' Builds chart-ready sales figures from the Tickets table, with one shared async function for each
' chart: sales by day, by order type, by server, by hour, by POS station and by open bar tab. Each
' function writes a SQL string that holds the full sum expression. It then cuts the tax terms
' and/or the gratuity term out with String.Replace, driven by the caller's flags. Next it opens
' its own connection, maps each row to an info object and returns the list. The functions share no
' state and can be called in any order. Any exception is passed to ErrorLog.WriteErrorLog and the
' function returns Nothing, so callers must handle a Nothing result as well as an empty list.
Imports SettingsHelpers
Imports LormeTia
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Public Class ChartData
    ''' <summary>
    ''' Runs one query per day, from DayRange days ago down to today, so DayRange 6 yields 7
    ''' entries, oldest first. A negative DayRange skips the loop and returns an empty list.
    ''' </summary>
    Public Shared Async Function ChartSalesByDay(DayRange As Integer, VatTax As Boolean, BusinessDayStartTime As DateTime, ReportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByDayInfo))
        Try
            Dim sql As String = ""
            Dim s1 = New List(Of ChartSalesByDayInfo)

            For i As Integer = DayRange To 0 Step -1
                ' The start and end of the window come from DateTimeHelpers, based on the calendar
                ' day and BusinessDayStartTime, and are passed as string parameters.
                Dim startTime As String = DateTimeHelpers.CalculateStartTime((Now.AddDays(-i)), BusinessDayStartTime)
                Dim endTime As String = DateTimeHelpers.CalculateEndTime((Now.AddDays(-i)), BusinessDayStartTime)
                ' The aggregate has no GROUP BY, so it always returns exactly one row, even for a
                ' day with no tickets. In that case the Sums are NULL and the Count is 0, which
                ' the defaults below handle.
                sql = "Select Sum(Subtotal + Tax1 + Tax2 + Tax3 - Discount + GratuityAmount+SurchargeAmount+DeliveryCharge) AS TotalAmount, Count(TicketId) AS OrderCount, "
                sql &= "Sum(Guests) AS GuestCount From Tickets Where Void = 0 And "
                sql &= "TimeDateStamp Between @StartTime And @EndTime"

                ' Each Replace pattern must match the SQL text exactly, spacing included, which is
                ' why the patterns differ from one function to the next. If it doesn't match, the
                ' term silently stays in the total.
                If VatTax = True Then
                    sql = sql.Replace("+ Tax1 + Tax2 + Tax3", "")
                End If

                ' The pattern "+ GratuityAmount" matches the text "+
                ' GratuityAmount+SurchargeAmount" above, so only the gratuity term is removed.
                If ReportsIncludeGratuities = False Then
                    sql = sql.Replace("+ GratuityAmount", "")
                End If

                ' A new connection is opened for every day, so the method makes DayRange+1 round
                ' trips.
                Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                    conn.Open()
                    Using cmd As New SqlClient.SqlCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@StartTime", startTime)
                        cmd.Parameters.AddWithValue("@EndTime", endTime)
                        Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                            While Await dt.ReadAsync
                                Dim LastSaleNode As New ChartSalesByDayInfo
                                With LastSaleNode
                                    ' The "m" format is .NET's month/day pattern, so the label
                                    ' shows month and day without a year in the current culture.
                                    .BusinessDate = (Now.AddDays(-i)).ToString("m")
                                    .TotalSales = FormatNumber(Common.DbHelpers.DoubleOrDefault(dt("TotalAmount"), 0), 2)
                                    ' Count never returns NULL, so OrderCount can be 0 on an empty
                                    ' day, which is why the average below is guarded. GuestCount
                                    ' falls back to 1 when Sum(Guests) is NULL.
                                    .OrderCount = Common.DbHelpers.IntOrDefault(dt("OrderCount"), 1)
                                    .GuestCount = Common.DbHelpers.IntOrDefault(dt("GuestCount"), 1)
                                    ' For example, 250.00 over 10 orders gives 25.00, and 0 orders
                                    ' gives 0 rather than a division.
                                    .OrderAverage = FormatNumber(If(.OrderCount = 0, 0, .TotalSales / .OrderCount), 2)
                                    .GuestAverage = FormatNumber(.TotalSales / .GuestCount, 2)
                                End With
                                s1.Add(LastSaleNode)
                            End While
                            cmd.Dispose()
                            dt.Close()
                            conn.Close()
                            conn.Dispose()
                        End Using
                    End Using
                End Using

            Next

            Return s1

        Catch ex As Exception
            ' The whole list is dropped on any error, even if earlier days succeeded.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Groups non-void, non-archived tickets by order type name. The inner join means order types
    ''' with no tickets don't appear. Percentages need the grand total, so they are filled in a
    ''' second pass after all rows are read.
    ''' </summary>
    Public Shared Async Function ChartSalesByOrderTypeData(VatTax As Boolean, ReportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByOrderTypeInfo))
        Try
            Dim sql As String = ""
            Dim s2 = New List(Of ChartSalesByOrderTypeInfo)
            Dim total As Double = 0

            sql = "SELECT OrderTypes.OrderType, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+Tickets.SurchargeAmount+Tickets.GratuityAmount+[DeliveryCharge]) AS TotalSales, "
            sql &= "Count(Tickets.TicketId) AS OrderCount, Sum(Tickets.Guests) AS GuestCount "
            sql &= "FROM OrderTypes INNER JOIN Tickets ON OrderTypes.OrderTypeId = Tickets.OrderTypeId "
            sql &= "WHERE (Tickets.Void=0) And (Tickets.Archived=0) GROUP BY OrderTypes.OrderType Order By OrderTypes.OrderType"

            If VatTax = True Then
                ' Here the tax columns are bracketed and unspaced, so this pattern differs from
                ' the one in ChartSalesByDay.
                sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
            End If

            If ReportsIncludeGratuities = False Then
                sql = sql.Replace("+Tickets.GratuityAmount", "")
            End If

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)

                    Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dt.ReadAsync
                            Dim LastSaleNode As New ChartSalesByOrderTypeInfo
                            With LastSaleNode
                                .TotalSales = Common.DbHelpers.DoubleOrDefault(dt("TotalSales"), 0)
                                ' The label embeds the group's own currency-formatted total, e.g.
                                ' the order type name followed by the amount in parentheses.
                                .OrderType = Common.DbHelpers.StringOrDefault(dt("OrderType"), "-") & " (" & FormatCurrency(.TotalSales) & ")"
                                total += .TotalSales
                                .GuestCount = Common.DbHelpers.IntOrDefault(dt("GuestCount"), 0)
                                .OrderCount = Common.DbHelpers.IntOrDefault(dt("OrderCount"), 0)
                            End With
                            s2.Add(LastSaleNode)
                        End While
                        ' With a total of 1200, a type with 300 gets 25. CInt rounds each value on
                        ' its own, so the percentages may not add up to exactly 100. If the total
                        ' is zero, the division is not finite and CInt throws, which the Catch
                        ' turns into Nothing.
                        For Each lastsale As ChartSalesByOrderTypeInfo In s2
                            lastsale.PercentText = CInt(lastsale.TotalSales / total * 100)
                        Next
                        cmd.Dispose()
                        dt.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            Return s2
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Groups non-void, non-archived tickets by UserId and resolves each user's display name.
    ''' </summary>
    Public Shared Async Function ChartSalesByServerData(VatTax As Boolean, ReportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByServerInfo))
        Try
            Dim sql As String = ""
            Dim s3 = New List(Of ChartSalesByServerInfo)

            sql = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[GratuityAmount]+[DeliveryCharge]) AS TotalSales, Count(Tickets.TicketId) AS CountOfTicketId, Tickets.UserId "
            sql &= "FROM Tickets WHERE ((Tickets.Void)=0) And Archived = 0 GROUP BY Tickets.UserId"

            If ReportsIncludeGratuities = False Then
                sql = sql.Replace("+[GratuityAmount]", "")
            End If
            If VatTax = True Then
                sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
            End If

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)

                    Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dt.ReadAsync
                            Dim LastSaleNode As New ChartSalesByServerInfo
                            With LastSaleNode
                                .UserId = Common.DbHelpers.IntOrDefault(dt("UserId"), 0)
                                ' The name lookup is awaited once per row while the reader is
                                ' still open, so each server adds one lookup.
                                .ServerName = Await MiscUtilities.UserFullName(.UserId)
                                .TotalSales = Common.DbHelpers.DoubleOrDefault(dt("TotalSales"), 0)
                            End With
                            s3.Add(LastSaleNode)
                        End While
                        cmd.Dispose()
                        dt.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return s3
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' DatePart(hh) yields 0–23 and the query has no date filter, so each bucket combines that hour
    ''' across all non-archived days. There is no ORDER BY, so rows come back in whatever order the
    ''' server returns them.
    ''' </summary>
    Public Shared Async Function ChartSalesByHourData(VatTax As Boolean, ReportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByHourInfo))
        Try
            Dim sql As String = ""
            Dim s4 = New List(Of ChartSalesByHourInfo)

            sql = "SELECT DatePart(hh,TimeDateStamp) AS SalesByHour, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[GratuityAmount]+[DeliveryCharge]) AS TotalSales, Count(Tickets.TicketId) AS CountOfTicketId "
            sql &= "FROM Tickets WHERE (Tickets.Void=0) And (Archived=0) GROUP BY DatePart(hh,TimeDateStamp) "

            If VatTax = True Then
                sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
            End If

            If ReportsIncludeGratuities = False Then
                sql = sql.Replace("+[GratuityAmount]", "")
            End If

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)

                    Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dt.ReadAsync
                            Dim LastSaleNode As New ChartSalesByHourInfo
                            ' The label is a two-line string: the hour text from
                            ' _miniReportHelpers.HourToString, then a CRLF, then for example " 12
                            ' Orders".
                            LastSaleNode.HourLabel = _miniReportHelpers.HourToString(CInt(dt("SalesByHour"))) &
                            vbCrLf & " " & dt("CountOfTicketId") & " " & "Orders"
                            LastSaleNode.TotalSales = Common.DbHelpers.DoubleOrDefault(dt("TotalSales"), 0)
                            s4.Add(LastSaleNode)
                        End While
                        cmd.Dispose()
                        dt.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return s4
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Groups non-void, non-archived tickets by TerminalId and labels each group with its terminal
    ''' number.
    ''' </summary>
    Public Shared Async Function ChartSalesByPosStationData(vatTax As Boolean, reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByPosStationInfo))
        Try
            Dim sql As String = ""
            Dim s5 = New List(Of ChartSalesByPosStationInfo)

            sql = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[GratuityAmount]+[DeliveryCharge]) AS TotalSales, Count(Tickets.TicketId) AS CountOfTicketId, Tickets.TerminalId "
            sql &= "FROM Tickets WHERE Tickets.Void = 0  And Archived = 0 GROUP BY Tickets.TerminalId "
            sql &= ""
            If vatTax = True Then
                sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
            End If

            If reportsIncludeGratuities = False Then
                sql = sql.Replace("+[GratuityAmount]", "")

            End If
            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)

                    Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dt.ReadAsync
                            Dim LastSaleNode As New ChartSalesByPosStationInfo
                            ' A NULL TerminalId is labelled "STATION 1", so it shares a label with
                            ' terminal 1 while staying a separate row.
                            LastSaleNode.StationName = "STATION " & Common.DbHelpers.IntOrDefault(dt("TerminalId"), 1)
                            LastSaleNode.TotalSales = Common.DbHelpers.DoubleOrDefault(dt("TotalSales"), 0)
                            s5.Add(LastSaleNode)
                        End While
                        cmd.Dispose()
                        dt.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return s5
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists open bar tabs: unsettled, non-void, non-archived tickets that have a BarTabs row.
    ''' Unlike the other functions, the discount is not subtracted here. Rows are sorted by
    ''' Subtotal, not by the computed total, so the order can differ from TotalSales order.
    ''' </summary>
    Public Shared Async Function ChartOpenBarTabsData(recordCount As Integer, vatTax As Boolean, reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartOpenBarTabsInfo))
        Try
            Dim sql As String = ""
            Dim s6 = New List(Of ChartOpenBarTabsInfo)
            Dim grandTotal As Double = 0
            Dim topvalue As Double = 0

            sql = "Select (Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 +Tickets.GratuityAmount+Tickets.DeliveryCharge+Tickets.SurchargeAmount) AS TotalSales, "
            sql &= "BarTabs.CustomerName, Tickets.TicketId From BarTabs Inner Join Tickets ON BarTabs.TicketId = Tickets.TicketId "
            sql &= "Where (Tickets.Settled = 0) And (Tickets.Void = 0) And (Tickets.Archived = 0) "
            sql &= "Order By Tickets.Subtotal Desc"

            If vatTax = True Then
                ' This pattern includes the space before the first plus sign, matching "Subtotal +
                ' Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3" in the text above.
                sql = sql.Replace("+ Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3", "")
            End If
            If reportsIncludeGratuities = False Then
                sql = sql.Replace("+Tickets.GratuityAmount", "")
            End If

            If recordCount > 0 Then
                ' Replace changes every case-sensitive "Select", and the string contains only one,
                ' so recordCount 5 turns it into "Select Top 5 (Tickets...". Zero or a negative
                ' value leaves the result unlimited.
                sql = sql.Replace("Select", "Select Top " & recordCount.ToString())
            End If

            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, conn)

                    Using dt As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dt.ReadAsync
                            Dim LastSaleNode As New ChartOpenBarTabsInfo
                            With LastSaleNode
                                .OrderId = Common.DbHelpers.IntOrDefault(dt("TicketId"), 0)
                                .TotalSales = Common.DbHelpers.DoubleOrDefault(dt("TotalSales"), 0)
                                .BarTabName = Common.DbHelpers.StringOrDefault(dt("CustomerName"), "-") & vbCrLf &
                            FormatCurrency(.TotalSales)
                                ' The running sum and maximum are kept while reading, because the
                                ' per-row ratios below need both values once the last row is in.
                                grandTotal += .TotalSales
                                If .TotalSales > topvalue Then
                                    topvalue = .TotalSales
                                End If
                            End With

                            s6.Add(LastSaleNode)
                        End While
                        cmd.Dispose()
                        dt.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            ' The ratio is 0 to 1, not a percentage: if the top tab is 80, a 20 tab gets 0.25.
            ' With no rows the loop doesn't run. If topvalue stays 0, the Double division gives
            ' NaN or Infinity rather than throwing.
            For Each bartab As ChartOpenBarTabsInfo In s6
                bartab.GrandTotal = grandTotal
                bartab.PercentOfMaximum = bartab.TotalSales / topvalue
            Next
            Return s6
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
