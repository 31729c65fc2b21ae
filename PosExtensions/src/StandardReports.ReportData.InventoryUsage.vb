' Runs caller-supplied SQL queries for inventory reports and turns each result row into a report
' info object, returning the rows as a list in reader order. All three functions follow the same
' pattern: open a connection with ConnString, stream rows with an async reader, and map columns
' through the OrDefault helpers so that nulls become empty strings, zero or the current time. Any
' exception is logged through WriteErrorLog and Nothing is returned. The items summary first loads
' remaining quantities from InventoryHelpers and uses them in place of the queried actual
' quantity.
Imports System.Data
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.InventoryModule
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class StandardReports
    ''' <summary>
    ''' The sql text must return every column read below by name, or the indexer throws and the
    ''' whole call returns Nothing.
    ''' </summary>
    Public Shared Async Function InventoryItemsSummaryReport(sql As String) As Task(Of IEnumerable(Of InventoryItemsSummaryReportInfo))
        Try
            ' The remaining quantities are fetched once, before the connection opens, so every row
            ' is matched against the same in-memory collection rather than triggering a lookup per
            ' row.
            Dim remainingCases = Await InventoryHelpers.GetInventoryQuantityRemaining()
            Dim lReports As New List(Of InventoryItemsSummaryReportInfo)
            Using conn As New SqlConnection(ConnString)
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await rdr.ReadAsync
                            Dim report As New InventoryItemsSummaryReportInfo

                            report.InventoryCategory = StringOrDefault(rdr("InventoryCategory"), "")
                            report.InventoryId = IntOrDefault(rdr("InventoryId"), 0)
                            report.ItemName = StringOrDefault(rdr("ItemName"), "")
                            ' A null timestamp becomes the moment the row is read, not a fixed
                            ' date, so rows without one can differ by milliseconds.
                            report.TimeDateStamp = DateOrDefault(rdr("TimeDateStamp"), Now)
                            report.Supplier = StringOrDefault(rdr("Supplier"), "")
                            report.CaseSKU = StringOrDefault(rdr("CaseSKU"), "")
                            report.CaseCost = DoubleOrDefault(rdr("CaseCost"), 0)
                            report.ReorderLevel = DoubleOrDefault(rdr("ReorderLevel"), 0)
                            report.MaximumQuantity = DoubleOrDefault(rdr("MaximumQuantity"), 0)
                            report.ItemsPerPack = IntOrDefault(rdr("ItemsPerPack"), 0)
                            report.PacksPerCase = IntOrDefault(rdr("PacksPerCase"), 0)
                            report.CurrentQuantityEstimate = DoubleOrDefault(rdr("CurrentQuantityEstimate"), 0)
                            ' The value read here is always overwritten at the next assignment, so
                            ' the query column only has to exist; its contents do not reach the
                            ' report.
                            report.CurrentQuantityActual = DoubleOrDefault(rdr("CurrentQuantityActual"), 0)
                            report.AisleName = StringOrDefault(rdr("AisleName"), "")
                            report.InventoryUnitAbbreviation = StringOrDefault(rdr("InventoryUnitAbbreviation"), "")

                            ' Matches on IntegerValue = InventoryId. If an id appears more than once in the
                            ' remaining quantities, only the first entry is used.
                            Dim ii = remainingCases.Where(Function(w) w.IntegerValue = report.InventoryId).FirstOrDefault()
                            ' An item with no remaining-quantity entry reports 0 rather than
                            ' keeping the database value; for example, InventoryId 7 with no match
                            ' gives 0 even if the column held 12.
                            report.CurrentQuantityActual = If(ii Is Nothing, 0, ii.DoubleValue)

                            lReports.Add(report)
                        End While
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            ' A query that yields no rows returns an empty list, which callers can tell apart from
            ' the Nothing returned on failure.
            Return lReports
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Callers must check for Nothing before enumerating, because errors are swallowed here
            ' rather than rethrown.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads five columns per row; any grouping or summing behind SumQty and SumCost happens in the
    ''' sql text, not in this code.
    ''' </summary>
    Public Shared Async Function InventoryUsageSummaryReport(sql As String) As Task(Of IEnumerable(Of InventoryUsageSummaryReportInfo))
        Try
            Dim lReports As New List(Of InventoryUsageSummaryReportInfo)
            Using conn As New SqlConnection(ConnString)
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await rdr.ReadAsync
                            Dim report As New InventoryUsageSummaryReportInfo

                            report.ItemName = StringOrDefault(rdr("ItemName"), "")
                            report.InventoryUnit = StringOrDefault(rdr("InventoryUnit"), "")
                            report.Supplier = StringOrDefault(rdr("Supplier"), "")
                            report.SumQty = DoubleOrDefault(rdr("SumQty"), 0)
                            report.SumCost = DoubleOrDefault(rdr("SumCost"), 0)

                            lReports.Add(report)
                        End While
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return lReports
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The row mapping matches the usage summary exactly; only the result type differs, so any
    ''' per-supplier grouping depends entirely on the query passed in.
    ''' </summary>
    Public Shared Async Function InventoryUsageBySupplierReport(sql As String) As Task(Of IEnumerable(Of InventoryUsageBySupplierReportInfo))
        Try
            Dim lReports As New List(Of InventoryUsageBySupplierReportInfo)
            Using conn As New SqlConnection(ConnString)
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await rdr.ReadAsync
                            Dim report As New InventoryUsageBySupplierReportInfo
                            report.ItemName = StringOrDefault(rdr("ItemName"), "")
                            report.InventoryUnit = StringOrDefault(rdr("InventoryUnit"), "")
                            report.Supplier = StringOrDefault(rdr("Supplier"), "")
                            report.SumQty = DoubleOrDefault(rdr("SumQty"), 0)
                            report.SumCost = DoubleOrDefault(rdr("SumCost"), 0)

                            lReports.Add(report)
                        End While
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            Return lReports
        Catch ex As Exception
            WriteErrorLog(ex)
            ' As with the other reports, a failure anywhere, including opening the connection,
            ' yields Nothing after logging.
            Return Nothing
        End Try
    End Function
End Class
