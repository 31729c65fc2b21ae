' Runs SQL text supplied by the caller against the configured connection string and turns each
' result row into a typed report row for three reports: inventory received, PLU list and retail
' item summary. All three methods follow the same path: open the connection, stream rows with the
' async reader, map each named column through the helper fallbacks, and collect the rows into a
' list. Any exception is logged under the method's name and Nothing is returned instead of a list,
' so callers must check for Nothing before using the result.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class StandardReports

#Region "Data"


#Region "Inventory Reports Data"


    ''' <summary>
    ''' The SQL runs exactly as given, with no parameters added, so the caller owns the query and
    ''' must return every column read below. The list keeps the reader's row order, and a query with
    ''' no rows yields an empty list rather than Nothing.
    ''' </summary>
    Public Shared Async Function InventoryReceivedByCategoryReport(sql As String) As Task(Of IEnumerable(Of InventoryReceivedByCategoryReportInfo))
        Try
            Dim l As New List(Of InventoryReceivedByCategoryReportInfo)
            Using c As New SqlConnection(ConnectionString.ConnString)

                c.Open()
                Using cm As New SqlCommand(sql, c)
                    Using rdr As SqlDataReader = Await cm.ExecuteReaderAsync

                        Do While Await rdr.ReadAsync
                            ' Columns are looked up by name, so a query missing any of them makes
                            ' the reader throw. The catch below then discards every row already
                            ' read and the whole report becomes Nothing. The fallback for
                            ' TimeDateStamp is Now, which is evaluated again for each row, so rows
                            ' with a missing stamp can show slightly different times.
                            Dim inv As New InventoryReceivedByCategoryReportInfo With {
                        .Supplier = StringOrDefault(rdr("Supplier"), ""),
                        .ItemName = StringOrDefault(rdr("ItemName"), ""),
                        .UnitCost = DoubleOrDefault(rdr("UnitCost"), 0),
                        .QtyReceived = DoubleOrDefault(rdr("QtyReceived"), 0),
                        .QtyRemaining = DoubleOrDefault(rdr("QtyRemaining"), 0),
                        .UserId = IntOrDefault(rdr("UserId"), 0),
                        .InvoiceNumber = StringOrDefault(rdr("InvoiceNumber"), ""),
                        .TimeDateStamp = DateOrDefault(rdr("TimeDateStamp"), Now),
                        .ReceivedBy = StringOrDefault(rdr("ReceivedBy"), ""),
                        .InventoryUnitAbbreviation = StringOrDefault(rdr("InventoryUnitAbbreviation"), "")
                        }

                            l.Add(inv)
                        Loop
                        cm.Dispose()
                        rdr.Close()
                        c.Close()
                        c.Dispose()
                    End Using
                End Using
            End Using

            Return l

        Catch ex As Exception
            ' The error is logged under this method's name, and Nothing marks a failure, which
            ' keeps it distinct from an empty report.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(InventoryReceivedByCategoryReport))
            Return Nothing
        End Try
    End Function

#End Region

#Region "PLU"


    ''' <summary>
    ''' The query must return ItemName, Price and PLU. Each row is mapped through the same fallback
    ''' helpers, with 0 as the fallback for Price and PLU.
    ''' </summary>
    Public Shared Async Function PluListReport(sql As String) As Task(Of IEnumerable(Of PLUListReportInfo))
        Try
            Dim l As New List(Of PLUListReportInfo)
            Using c As New SqlConnection(ConnectionString.ConnString)
                c.Open()
                Using cm As New SqlCommand(sql, c)
                    Using rdr As SqlDataReader = Await cm.ExecuteReaderAsync

                        Do While Await rdr.ReadAsync
                            Dim i As New PLUListReportInfo With {
                                .ItemName = StringOrDefault(rdr("ItemName"), ""),
                                .Price = DoubleOrDefault(rdr("Price"), 0),
                                .PLU = IntOrDefault(rdr("PLU"), 0)
                                }
                            l.Add(i)
                        Loop
                        cm.Dispose()
                        rdr.Close()
                        c.Close()
                        c.Dispose()
                    End Using
                End Using
            End Using

            Return l

        Catch ex As Exception
            ' As with the other reports, a failed query is logged and returned as Nothing instead
            ' of a partial list.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(PluListReport))
            Return Nothing
        End Try
    End Function


#End Region


#Region "Retail Items Summary Report"


    ''' <summary>
    ''' The query must return all nine columns read below, including SKU as text and PriceByWeight
    ''' and VerifyAge as flags.
    ''' </summary>
    Public Shared Async Function RetailItemsSummaryReport(sql As String) As Task(Of IEnumerable(Of RetailItemsSummaryReportInfo))

        Try
            Dim l As New List(Of RetailItemsSummaryReportInfo)
            Using c As New SqlConnection(ConnectionString.ConnString)

                c.Open()
                Using cm As New SqlCommand(sql, c)
                    Using rdr As SqlDataReader = Await cm.ExecuteReaderAsync

                        Do While Await rdr.ReadAsync
                            ' The flag columns use False as their fallback, and the numeric
                            ' columns use 0.
                            Dim ri As New RetailItemsSummaryReportInfo With {
                        .MenuCategoryName = StringOrDefault(rdr("MenuCategoryName"), ""),
                        .ItemName = StringOrDefault(rdr("ItemName"), ""),
                        .Price = DoubleOrDefault(rdr("Price"), 0),
                        .TaxRate = DoubleOrDefault(rdr("TaxRate"), 0),
                        .Deposit = DoubleOrDefault(rdr("Deposit"), 0),
                        .PriceByWeight = BoolOrDefault(rdr("PriceByWeight"), False),
                        .VerifyAge = BoolOrDefault(rdr("VerifyAge"), False),
                        .PLU = IntOrDefault(rdr("PLU"), 0),
                        .SKU = StringOrDefault(rdr("SKU"), "")
                        }
                            l.Add(ri)
                        Loop
                        cm.Dispose()
                        rdr.Close()
                        c.Close()
                        c.Dispose()
                    End Using
                End Using
            End Using

            Return l
        Catch ex As Exception
            ' A failure at any point, including a single bad column value, is logged and the whole
            ' summary is returned as Nothing.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(RetailItemsSummaryReport))
            Return Nothing
        End Try

    End Function


#End Region


#End Region


End Class
