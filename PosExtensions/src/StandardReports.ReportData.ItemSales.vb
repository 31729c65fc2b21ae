' Four report loaders each run a caller-supplied SQL query on a new connection, turn every
' returned row into a typed report record and hand back the list in reader order. Column values
' are read through DbHelpers with an empty-string or zero default. The physical count report also
' fetches the remaining inventory quantities first and joins them to each row by inventory id. Any
' exception is written to the error log and the method returns Nothing, so callers must tell
' Nothing (failure) apart from an empty list (no rows). The SQL runs exactly as given, so its
' result set must expose every column name the method reads.
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.InventoryModule

Partial Public Class StandardReports
    Public Shared Async Function InventoryPhysicalCountReport(sql As String) As Task(Of IEnumerable(Of InventoryPhysicalCountReportInfo))
        Try
            ' The remaining quantities are loaded before the connection opens, so a failure here
            ' also ends in the catch block and returns Nothing.
            Dim quanAmount As List(Of IntegerDoubleValuePair) = Await InventoryHelpers.GetInventoryQuantityRemaining()
            Dim reportRows As New List(Of InventoryPhysicalCountReportInfo)
            Dim sqlDataReader As SqlClient.SqlDataReader
            Using sqlConnection As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)
                sqlDataReader = Await sqlCommand.ExecuteReaderAsync()
                Do While Await sqlDataReader.ReadAsync
                    Dim newRow As New InventoryPhysicalCountReportInfo
                    With newRow
                        .AisleName = DbHelpers.StringOrDefault(sqlDataReader("AisleName"), "")
                        .InventoryCategory = DbHelpers.StringOrDefault(sqlDataReader("InventoryCategory"), "")
                        ' InventoryId defaults to 0 and is the key used below to find the matching
                        ' remaining-quantity pair.
                        .InventoryId = DbHelpers.IntOrDefault(sqlDataReader("InventoryId"), 0)
                        .ItemName = DbHelpers.StringOrDefault(sqlDataReader("ItemName"), "")
                        .InventoryUnitAbbreviation = DbHelpers.StringOrDefault(sqlDataReader("InventoryUnitAbbreviation"), "")
                        ' This value from the query is replaced a few lines below by the
                        ' remaining-quantity lookup.
                        .CurrentQuantityEstimate = DbHelpers.DoubleOrDefault(sqlDataReader("CurrentQuantityEstimate"), 0)
                        .UnitSKU = DbHelpers.StringOrDefault(sqlDataReader("UnitSKU"), "")
                        .PackSKU = DbHelpers.StringOrDefault(sqlDataReader("PackSKU"), "")
                        .CaseSKU = DbHelpers.StringOrDefault(sqlDataReader("CaseSKU"), "")
                        .ReorderLevel = DbHelpers.DoubleOrDefault(sqlDataReader("ReorderLevel"), 0)
                        ' Searches the whole quantity list once per row, so the cost grows with
                        ' rows times pairs; if several pairs share an id, only the first is used.
                        Dim quanAmountRow As IntegerDoubleValuePair = quanAmount.
                            Where(Function(a) a.IntegerValue = .InventoryId).
                            FirstOrDefault
                        ' Items without a matching pair show 0, e.g. InventoryId 12 with no pair
                        ' in the list reports 0 even if the query returned 5 for
                        ' CurrentQuantityEstimate.
                        .CurrentQuantityEstimate = If(quanAmountRow Is Nothing, 0, quanAmountRow.DoubleValue)
                    End With
                    reportRows.Add(newRow)
                Loop
                ' The reader is closed before the connection; the Using block still disposes the
                ' connection if an exception leaves the loop early.
                sqlCommand.Dispose()
                sqlDataReader.Close()
                sqlConnection.Close()
            End Using
            Return reportRows
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Returning Nothing instead of rethrowing hides the error from the caller apart from
            ' the log entry.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Expects MenuCategoryName, ItemName, SumOfQuantity and SumOfPrice columns; each row is
    ''' appended as read, with no grouping or sorting here.
    ''' </summary>
    Public Shared Async Function BarItemSalesReport(sql As String) As Task(Of IEnumerable(Of BarItemSalesReportInfo))
        Try
            Dim reportRows As New List(Of BarItemSalesReportInfo)
            Dim sqlDataReader As SqlClient.SqlDataReader
            Using sqlConnection As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)
                sqlDataReader = Await sqlCommand.ExecuteReaderAsync()
                Do While Await sqlDataReader.ReadAsync
                    Dim newRow As New BarItemSalesReportInfo
                    newRow.MenuCategoryName = DbHelpers.StringOrDefault(sqlDataReader("MenuCategoryName"), "")
                    newRow.ItemName = DbHelpers.StringOrDefault(sqlDataReader("ItemName"), "")
                    ' Quantity and price sums are read as Double, with 0 used as the default.
                    newRow.SumOfQuantity = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfQuantity"), 0)
                    newRow.SumOfPrice = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfPrice"), 0)
                    reportRows.Add(newRow)
                Loop
                sqlCommand.Dispose()
                sqlDataReader.Close()
                sqlConnection.Close()
            End Using
            Return reportRows
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same flow as the bar item report, but rows carry no menu category, so the query only needs
    ''' ItemName, SumOfQuantity and SumOfPrice.
    ''' </summary>
    Public Shared Async Function BarModifierSalesReport(sql As String) As Task(Of IEnumerable(Of BarModifierSalesReportInfo))
        Try
            Dim reportRows As New List(Of BarModifierSalesReportInfo)
            Dim sqlDataReader As SqlClient.SqlDataReader
            Using sqlConnection As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)
                sqlDataReader = Await sqlCommand.ExecuteReaderAsync()
                Do While Await sqlDataReader.ReadAsync
                    Dim newRow As New BarModifierSalesReportInfo
                    newRow.ItemName = DbHelpers.StringOrDefault(sqlDataReader("ItemName"), "")
                    newRow.SumOfQuantity = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfQuantity"), 0)
                    newRow.SumOfPrice = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfPrice"), 0)
                    reportRows.Add(newRow)
                Loop
                sqlCommand.Dispose()
                sqlDataReader.Close()
                sqlConnection.Close()
            End Using
            Return reportRows
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the same four columns as the bar item report into its own record type; which items
    ''' count as regular or retail is decided only by the supplied SQL.
    ''' </summary>
    Public Shared Async Function RegularAndRetailItemSalesReport(sql As String) As Task(Of IEnumerable(Of RegularAndRetailItemSalesReportInfo))
        Try
            Dim reportRows As New List(Of RegularAndRetailItemSalesReportInfo)
            Dim sqlDataReader As SqlClient.SqlDataReader
            Using sqlConnection As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)
                sqlDataReader = Await sqlCommand.ExecuteReaderAsync()
                Do While Await sqlDataReader.ReadAsync
                    Dim newRow As New RegularAndRetailItemSalesReportInfo
                    newRow.MenuCategoryName = DbHelpers.StringOrDefault(sqlDataReader("MenuCategoryName"), "")
                    newRow.ItemName = DbHelpers.StringOrDefault(sqlDataReader("ItemName"), "")
                    newRow.SumOfQuantity = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfQuantity"), 0)
                    newRow.SumOfPrice = DbHelpers.DoubleOrDefault(sqlDataReader("SumOfPrice"), 0)
                    reportRows.Add(newRow)
                Loop
                sqlCommand.Dispose()
                sqlDataReader.Close()
                sqlConnection.Close()
            End Using
            Return reportRows
        Catch ex As Exception
            ' Logged the same way as the other reports, leaving the caller only a Nothing result
            ' to detect the failure.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
