' Loads inventory report data for the StandardReports class. Three of the methods run a
' caller-supplied SQL query over a connection built from ConnectionString.ConnString(False), read
' every row asynchronously, and map columns by name into report-info objects collected in a List.
' ReportsListToArray instead gathers the button captions of the custom report definitions. All
' four share one error path: any exception goes to ErrorLog.WriteErrorLog and the task yields
' Nothing. Callers must therefore check for Nothing as well as for an empty result. The methods
' keep no shared state, so they can be called in any order.
Imports System.Threading.Tasks
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers
Partial Public Class StandardReports

    ''' <summary>
    ''' Returns one entry per row, in the order the reader yields them. The query must return the
    ''' columns InventoryCategory, ItemName, InventoryUnit, SumQty and SumCost. A missing name makes
    ''' Item throw, which turns the whole result into Nothing. A query that matches no rows gives an
    ''' empty list.
    ''' </summary>
    Public Shared Async Function InventoryUsageByCategoryReport(sql As String) As Task(Of IEnumerable(Of InventoryUsageByCategoryReportInfo))

        Try

            Dim usages As New List(Of InventoryUsageByCategoryReportInfo)

            Dim sqlDr As Data.SqlClient.SqlDataReader
            Dim sqlCmd As Data.SqlClient.SqlCommand

            ' The Using block disposes the connection even when an awaited read throws and control
            ' jumps to the Catch.
            Using con As New Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                con.Open()

                sqlCmd = New Data.SqlClient.SqlCommand(sql, con)

                sqlDr = Await sqlCmd.ExecuteReaderAsync
                While Await sqlDr.ReadAsync
                    Dim iu As New InventoryUsageByCategoryReportInfo
                    With iu
                        ' Each column passes through a DbHelpers helper with a fallback value: ""
                        ' for text and 0 for numbers.
                        .InventoryCategory = DbHelpers.StringOrDefault(sqlDr.Item("InventoryCategory"), "")
                        .ItemName = DbHelpers.StringOrDefault(sqlDr.Item("ItemName"), "")
                        .InventoryUnit = DbHelpers.StringOrDefault(sqlDr.Item("InventoryUnit"), "")
                        .SumQty = DbHelpers.DoubleOrDefault(sqlDr.Item("SumQty"), 0D)
                        .SumCost = DbHelpers.DoubleOrDefault(sqlDr.Item("SumCost"), 0D)

                    End With
                    usages.Add(iu)

                End While

                sqlCmd.Dispose()
                sqlDr.Close()
                con.Close()
                con.Dispose()
            End Using

            ' The filled List is returned through the IEnumerable return type.
            Return usages
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Follows the same pattern as the category report, with DayNumber and DayName added. Rows keep
    ''' the query's order, so any grouping or sorting by day must come from the SQL itself.
    ''' </summary>
    Public Shared Async Function InventoryUsageByWeekdayReport(sql As String) As Task(Of IEnumerable(Of InventoryUsageByWeekdayReportInfo))

        Try

            Dim usages As New List(Of InventoryUsageByWeekdayReportInfo)

            Dim sqlDr As Data.SqlClient.SqlDataReader
            Dim sqlCmd As Data.SqlClient.SqlCommand

            Using con As New Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                con.Open()

                sqlCmd = New Data.SqlClient.SqlCommand(sql, con)

                sqlDr = Await sqlCmd.ExecuteReaderAsync
                While Await sqlDr.ReadAsync
                    Dim iu As New InventoryUsageByWeekdayReportInfo
                    With iu
                        ' DayNumber is read as an integer with 0 as its fallback.
                        .DayNumber = DbHelpers.IntOrDefault(sqlDr.Item("DayNumber"), 0)
                        .DayName = DbHelpers.StringOrDefault(sqlDr.Item("DayName"), "")
                        .InventoryCategory = DbHelpers.StringOrDefault(sqlDr.Item("InventoryCategory"), "")
                        .ItemName = DbHelpers.StringOrDefault(sqlDr.Item("ItemName"), "")
                        .InventoryUnit = DbHelpers.StringOrDefault(sqlDr.Item("InventoryUnit"), "")
                        .SumQty = DbHelpers.DoubleOrDefault(sqlDr.Item("SumQty"), 0D)
                        .SumCost = DbHelpers.DoubleOrDefault(sqlDr.Item("SumCost"), 0D)
                    End With
                    usages.Add(iu)

                End While

                sqlCmd.Dispose()
                sqlDr.Close()
                con.Close()
                con.Dispose()
            End Using

            Return usages
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Adds the ButtonText of each definition from CustomReportDefinitions(False), in the order
    ''' that call returns them. The ArrayList is untyped, so readers must cast its entries.
    ''' </summary>
    Public Shared Async Function ReportsListToArray() As Task(Of ArrayList)

        Try

            Dim al As New ArrayList

            For Each r In Await CustomReportDefinitions(False)
                al.Add(r.ButtonText)

            Next


            Return al
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps ten named columns per row. The query must supply all of them, including UserId as an
    ''' integer and InventoryUnitAbbreviation, or the method returns Nothing.
    ''' </summary>
    Public Shared Async Function InventoryReceivedBySupplierReport(sql As String) As Task(Of IEnumerable(Of InventoryReceivedBySupplierReportInfo))

        Try

            Dim received As New List(Of InventoryReceivedBySupplierReportInfo)

            Dim sqlDr As Data.SqlClient.SqlDataReader
            Dim sqlCmd As Data.SqlClient.SqlCommand

            Using con As New Data.SqlClient.SqlConnection(ConnectionString.ConnString(False))
                con.Open()

                sqlCmd = New Data.SqlClient.SqlCommand(sql, con)

                sqlDr = Await sqlCmd.ExecuteReaderAsync
                While Await sqlDr.ReadAsync
                    Dim iu As New InventoryReceivedBySupplierReportInfo
                    With iu
                        .Supplier = DbHelpers.StringOrDefault(sqlDr.Item("Supplier"), "")
                        .ItemName = DbHelpers.StringOrDefault(sqlDr.Item("ItemName"), "")
                        .UnitCost = DbHelpers.DoubleOrDefault(sqlDr.Item("UnitCost"), 0D)
                        .QtyReceived = DbHelpers.DoubleOrDefault(sqlDr.Item("QtyReceived"), 0D)
                        .QtyRemaining = DbHelpers.DoubleOrDefault(sqlDr.Item("QtyRemaining"), 0D)
                        .UserId = DbHelpers.IntOrDefault(sqlDr.Item("UserId"), 0)
                        .InvoiceNumber = DbHelpers.StringOrDefault(sqlDr.Item("InvoiceNumber"), "")
                        ' The fallback is the local time at the moment this row is read, so rows
                        ' without a stamp can carry slightly different times.
                        .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr.Item("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                        .ReceivedBy = DbHelpers.StringOrDefault(sqlDr.Item("ReceivedBy"), "")

                        .InventoryUnitAbbreviation = DbHelpers.StringOrDefault(sqlDr.Item("InventoryUnitAbbreviation"), "")
                    End With
                    received.Add(iu)

                End While

                sqlCmd.Dispose()
                sqlDr.Close()
                con.Close()
                con.Dispose()
            End Using

            Return received
        Catch ex As Exception
            ' The exception is logged rather than rethrown, so the awaiting caller sees Nothing
            ' instead of an error.
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function


End Class
