' These shared async functions each run a caller-supplied SQL query on the connection from
' ConnectionString.ConnString(False). Each reads every returned row into a new report-info object
' through the StringOrDefault, IntOrDefault and DoubleOrDefault helpers, and returns the filled
' list. They share no state, and each opens and closes its own connection. On any exception the
' error goes to ErrorLog and the caller gets Nothing instead of a list, so a caller can tell a
' failed query (Nothing) from one that returned no rows (an empty list).
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Imports System.Runtime.CompilerServices

Partial Public Class StandardReports

    ''' <summary>
    ''' The sql string runs exactly as given, with no parameters added. Its result must contain the
    ''' columns OptionalGroupDescription, ItemName, SumOfQuantity and SumOfPrice. A missing column
    ''' makes rdr.Item throw, which ends the whole call with Nothing.
    ''' </summary>
    Public Shared Async Function RegularModifierSalesReport(sql As String) As Task(Of IEnumerable(Of RegularModifierSalesReportInfo))
        Try
            Dim reportInfoList As New List(Of RegularModifierSalesReportInfo)
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                ' Open is synchronous, so the calling thread blocks while the connection is made.
                ' Only the query execution and row reads below are awaited.
                cn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                Using rdr = Await cmd.ExecuteReaderAsync()
                    Dim reportInfo As RegularModifierSalesReportInfo
                    ' ReadAsync moves forward one row per loop. A fresh object is created on each
                    ' pass, so every list entry is its own instance; reusing one instance would
                    ' leave the list holding many references to the last row.
                    While Await rdr.ReadAsync
                        reportInfo = New RegularModifierSalesReportInfo
                        ' Each value goes through its OrDefault helper with the fallback passed
                        ' here ("" for text, 0.0 for amounts), so rows come back with those values
                        ' in place of the raw column values the helpers replace.
                        reportInfo.OptionalGroupDescription = StringOrDefault(rdr.Item("OptionalGroupDescription"), "")
                        reportInfo.ItemName = StringOrDefault(rdr.Item("ItemName"), "")
                        reportInfo.SumOfQuantity = DoubleOrDefault(rdr.Item("SumOfQuantity"), 0.0)
                        reportInfo.SumOfPrice = DoubleOrDefault(rdr.Item("SumOfPrice"), 0.0)
                        reportInfoList.Add(reportInfo)
                    End While
                    ' These explicit closes run only when the loop finishes normally. Leaving the
                    ' Using blocks still disposes the reader and connection if an exception skips
                    ' these lines.
                    cmd.Dispose()
                    rdr.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            ' Entries keep the row order of the query, so any sorting must be done in the SQL.
            Return reportInfoList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure (connection, SQL, or a missing or unconvertible column) ends up here,
            ' and rows already read are dropped.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Follows the same read pattern, but the query must supply MenuCategoryName in place of
    ''' OptionalGroupDescription.
    ''' </summary>
    Public Shared Async Function RetailSalesByCategoryReport(sql As String) As Task(Of IEnumerable(Of RetailSalesByCategoryReportInfo))
        Try
            Dim reportInfoList As New List(Of RetailSalesByCategoryReportInfo)
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                Using rdr = Await cmd.ExecuteReaderAsync()
                    Dim reportInfo As RetailSalesByCategoryReportInfo
                    While Await rdr.ReadAsync
                        reportInfo = New RetailSalesByCategoryReportInfo
                        reportInfo.MenuCategoryName = StringOrDefault(rdr.Item("MenuCategoryName"), "")
                        reportInfo.ItemName = StringOrDefault(rdr.Item("ItemName"), "")
                        reportInfo.SumOfQuantity = DoubleOrDefault(rdr.Item("SumOfQuantity"), 0.0)
                        reportInfo.SumOfPrice = DoubleOrDefault(rdr.Item("SumOfPrice"), 0.0)
                        reportInfoList.Add(reportInfo)
                    End While
                    cmd.Dispose()
                    rdr.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            Return reportInfoList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Hour, ticket count and guest total are read as integers, and the money columns as doubles.
    ''' Because IntOrDefault falls back to 0, a row whose SalesByHour value the helper replaces with
    ''' the fallback looks the same as a real hour 0 row.
    ''' </summary>
    Public Shared Async Function SalesByHourReport(sql As String) As Task(Of IEnumerable(Of SalesByHourReportInfo))
        Try
            Dim reportInfoList As New List(Of SalesByHourReportInfo)
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                Using rdr = Await cmd.ExecuteReaderAsync()
                    Dim reportInfo As SalesByHourReportInfo
                    While Await rdr.ReadAsync
                        reportInfo = New SalesByHourReportInfo
                        reportInfo.SalesByHour = IntOrDefault(rdr.Item("SalesByHour"), 0)
                        reportInfo.CountOfTicketId = IntOrDefault(rdr.Item("CountOfTicketId"), 0)
                        reportInfo.SumOfGuests = IntOrDefault(rdr.Item("SumOfGuests"), 0)
                        reportInfo.SumOfSubtotal = DoubleOrDefault(rdr.Item("SumOfSubtotal"), 0.0)
                        reportInfo.TotalTax = DoubleOrDefault(rdr.Item("TotalTax"), 0.0)
                        reportInfo.SumOfGratuityAmount = DoubleOrDefault(rdr.Item("SumOfGratuityAmount"), 0.0)
                        reportInfo.SumOfDiscount = DoubleOrDefault(rdr.Item("SumOfDiscount"), 0.0)
                        ' MaxOrder and MinOrder are copied straight from the query. No comparison
                        ' is made here, so they are only as correct as the SQL's aggregates.
                        reportInfo.MaxOrder = DoubleOrDefault(rdr.Item("MaxOrder"), 0.0)
                        reportInfo.MinOrder = DoubleOrDefault(rdr.Item("MinOrder"), 0.0)
                        reportInfoList.Add(reportInfo)
                    End While
                    cmd.Dispose()
                    rdr.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            Return reportInfoList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The query must supply ReportCaption, CountOfItemName, ItemName, SumOfQuantity, SumOfPrice
    ''' and SumPriceTax. CountOfItemName is the only integer among them.
    ''' </summary>
    Public Shared Async Function SalesByItemTypeReport(sql As String) As Task(Of IEnumerable(Of SalesByItemTypeReportInfo))
        Try
            Dim reportInfoList As New List(Of SalesByItemTypeReportInfo)
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                Using rdr = Await cmd.ExecuteReaderAsync()
                    Dim reportInfo As SalesByItemTypeReportInfo
                    While Await rdr.ReadAsync
                        reportInfo = New SalesByItemTypeReportInfo
                        reportInfo.ReportCaption = StringOrDefault(rdr.Item("ReportCaption"), "")
                        reportInfo.CountOfItemName = IntOrDefault(rdr.Item("CountOfItemName"), 0)
                        reportInfo.ItemName = StringOrDefault(rdr.Item("ItemName"), "")
                        reportInfo.SumOfQuantity = DoubleOrDefault(rdr.Item("SumOfQuantity"), 0.0)
                        reportInfo.SumOfPrice = DoubleOrDefault(rdr.Item("SumOfPrice"), 0.0)
                        ' SumPriceTax is read as a separate column and is not derived here from
                        ' SumOfPrice, so the query alone decides how tax is included.
                        reportInfo.SumPriceTax = DoubleOrDefault(rdr.Item("SumPriceTax"), 0.0)
                        reportInfoList.Add(reportInfo)
                    End While
                    cmd.Dispose()
                    rdr.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            Return reportInfoList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
