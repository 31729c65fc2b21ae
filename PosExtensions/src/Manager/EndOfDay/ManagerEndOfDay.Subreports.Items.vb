' Builds three plain-text sections of the manager's end-of-day report: comped items, removed items
' and net sales by item type. Each function builds a SQL query over tickets that are not archived,
' runs it on its own connection and reads the rows in order. Each row becomes a line from
' MiniReportFormat, and the section heading comes from the shared _translations lookup. A function
' returns an empty string when the query yields no rows or when an exception is logged, so the
' caller can join the sections without checking them.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay
    ''' <summary>
    ''' Totals comped lines per item name, counting only detail rows with ItemStatusId 4 and a
    ''' positive price on tickets that are not void.
    ''' </summary>
    Private Shared Async Function ItemCompsReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim Retval As String = String.Empty
            Dim ReportText As String = String.Empty
            Dim GrandTotal As Double = 0D
            Dim QueryString As String = "Select TicketDetails.ItemName, Sum(TicketDetails.Quantity) As SumOfQuantity, Sum(TicketDetails.Price*TicketDetails.Quantity) AS SumOfPrice "
            QueryString = QueryString & "From Tickets Inner Join TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            QueryString = QueryString & "Where (Tickets.Archived = 0) And (Tickets.Void = 0) And (TicketDetails.Price>0) And (TicketDetails.ItemStatusId=4) "
            ' When scheduled orders are excluded, a ticket is kept only if it is not delayed, or
            ' if it is delayed and already settled; unsettled delayed tickets drop out.
            If Not includeScheduledOrders Then
                QueryString = QueryString & " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            ' Grouping is by name alone, so lines of one item at different prices merge; for
            ' example, 2 at 3.50 plus 1 at 4.00 gives SumOfQuantity 3 and SumOfPrice 11.00.
            QueryString = QueryString & "Group By TicketDetails.ItemName"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(QueryString, cn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If rdr.HasRows Then
                            Dim ItemText As String
                            ' Unlike the other two sections, this one ends its lines with
                            ' Environment.NewLine rather than a bare carriage return.
                            ReportText = ReportText & ControlChars.Cr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.SharedText, "COMPS SUMMARY")) & Environment.NewLine
                            Do While Await rdr.ReadAsync()
                                GrandTotal += Convert.ToDouble(rdr.Item("SumOfPrice"))
                                ' Replace removes every "- " in the name, not just a leading one,
                                ' so "- Fries" becomes "Fries" and "Fish - Chips" becomes "Fish
                                ' Chips".
                                ItemText = "   " & Replace(Convert.ToString(rdr.Item("ItemName")), "- ", String.Empty) & " (" & Convert.ToString(rdr.Item("SumOfQuantity")) & ")"
                                ReportText = ReportText & MiniReportFormat.ExpandLineRpt(ItemText, (FormatCurrency(rdr.Item("SumOfPrice")))) & Environment.NewLine
                            Loop
                            ' The rule and the grand total are right-aligned under the amount
                            ' column, because the left text is empty.
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & Environment.NewLine
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(String.Empty, (FormatCurrency(GrandTotal)))
                            ReportText = ReportText & Environment.NewLine
                        End If
                        cmd.Dispose()
                        rdr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            Return ReportText
        Catch ex As Exception
            ' The error is logged and an empty section is returned, so one failed query leaves out
            ' only its own section instead of stopping the whole report.
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists each removed detail line on its own, with no grouping and no void filter; the inner
    ''' join to RemovedItemReasons drops any line whose reason id has no matching reason row.
    ''' </summary>
    Private Shared Async Function RemovedItemsReport(ByVal vatTax As Boolean, ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim ReportText As String = String.Empty
            Dim ItemText As String = String.Empty
            Dim QueryString As String = "SELECT RemovedItemReasons.RemovedItemReason, TicketDetails.ItemName, "
            QueryString = QueryString & "TicketDetails.Price AS ItemPrice, TicketDetails.Quantity As Quantity, Tickets.Archived, Tickets.TicketId "
            QueryString = QueryString & "FROM RemovedItemReasons INNER JOIN (Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) ON "
            QueryString = QueryString & "RemovedItemReasons.RemovedItemReasonId = TicketDetails.RemovedItemReasonId "
            QueryString = QueryString & "WHERE (TicketDetails.RemovedItemReasonId>0) AND (Tickets.Archived=0)"
            If Not includeScheduledOrders Then
                QueryString = QueryString & " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            QueryString = QueryString & String.Empty
            If vatTax Then
                QueryString = QueryString.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(QueryString, cn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' Rows are only written after the heading, and only if the reader has
                        ' rows, so an empty result leaves ReportText empty.
                        If rdr.HasRows Then
                            ReportText = ReportText & ControlChars.Cr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.SharedText, "REMOVED ITEM SUMMARY")) & ControlChars.Cr & ControlChars.Cr
                            Do While Await rdr.ReadAsync()
                                ItemText = Convert.ToString(rdr.Item("ItemName"))
                                ItemText = Replace(ItemText, "- ", "")
                                ' Each row produces three lines, the ticket number, the reason
                                ' text and the item line, and then a blank line; the translations
                                ' are awaited again for every row.
                                ReportText = ReportText & "   " & Await _translations.TranStr(eScreenID.SharedText, "ORDER") & " #" & Convert.ToString(rdr.Item("TicketId")) & ControlChars.Cr
                                ReportText = ReportText & "   " & Convert.ToString(rdr.Item("RemovedItemReason")) & ControlChars.Cr
                                ' ItemPrice is the unit price and is not multiplied by quantity; a
                                ' removed line with quantity 2 at 5.00 shows QTY 2 and $5.00.
                                ReportText = ReportText & MiniReportFormat.ExpandLineRpt("   " & ItemText & " (" & Await _translations.TranStr(eScreenID.SharedText, "QTY") & " " & Convert.ToString(rdr.Item("Quantity")) & ")", (FormatCurrency(rdr.Item("ItemPrice")))) & ControlChars.Cr & ControlChars.Cr
                            Loop
                            ' This section has no grand total and ends with a dotted separator
                            ' centred in 40 columns.
                            ReportText = ReportText & MiniReportFormat.CenterLineRpt("....................................", 40)
                            ReportText = ReportText & ControlChars.Cr
                        End If
                        cmd.Dispose()
                        rdr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            Return ReportText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reports net sales per item type: price times quantity, less the pre-tax discount and the
    ''' line-item discount, over non-void tickets and detail rows whose ItemStatusId is not 3.
    ''' </summary>
    Private Shared Async Function SalesByItemTypeReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim ReportText As String = String.Empty
            ' CountOfItemTypeId counts detail rows, not units; one row of quantity 3 at 2.00 with
            ' a 0.50 pre-tax discount adds 5.50 to the sum and 1 to the count.
            Dim QueryString As String = "SELECT Sum((TicketDetails.Price*TicketDetails.Quantity)-TicketDetails.PreTaxDiscountAmount-TicketDetails.LineItemDiscountAmount) AS SumOfPrice, ItemTypes.ItemTypeId, Count(TicketDetails.ItemTypeId) AS CountOfItemTypeId "
            QueryString = QueryString & "From ItemTypes Inner Join (Tickets Inner Join TicketDetails "
            QueryString = QueryString & "On Tickets.TicketId = TicketDetails.TicketId) On ItemTypes.ItemTypeId = TicketDetails.ItemTypeId "
            QueryString = QueryString & "Where (Tickets.Archived = 0) And (Tickets.Void = 0) And (TicketDetails.ItemStatusId <> 3) "
            If Not includeScheduledOrders Then
                QueryString = QueryString & " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            QueryString = QueryString & "Group By ItemTypes.ItemTypeId"
            ' The grand total adds up the per-type net amounts, so it equals the net total of
            ' every line the filter keeps.
            Dim GrandTotal As Double = 0D
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(QueryString, cn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If rdr.HasRows Then
                            ReportText = ReportText & ControlChars.Cr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.SharedText, "SUBTOTAL BY ITEM TYPE")) & ControlChars.Cr
                            Do While Await rdr.ReadAsync()
                                GrandTotal += Convert.ToDouble(rdr.Item("SumOfPrice"))
                                ' The type label comes from FormatItemTypeDescription, which is
                                ' awaited once per row; ItemTypeId is converted to Int32 before
                                ' the call.
                                ReportText = ReportText & MiniReportFormat.ExpandLineRpt("   " & Await FormatItemTypeDescription(Convert.ToInt32(rdr.Item("ItemTypeId"))) & " (" & Convert.ToString(rdr.Item("CountOfItemTypeId")) & ")", (FormatCurrency(rdr.Item("SumOfPrice")))) & ControlChars.Cr
                            Loop
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & ControlChars.Cr
                            ReportText = ReportText & MiniReportFormat.ExpandLineRpt(String.Empty, (FormatCurrency(GrandTotal)))
                            ReportText = ReportText & ControlChars.Cr
                        End If
                        cmd.Dispose()
                        rdr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using
            Return ReportText
        Catch ex As Exception
            ' As with the other sections, a failure is logged and produces an empty string, so the
            ' end-of-day text simply lacks this subtotal.
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
