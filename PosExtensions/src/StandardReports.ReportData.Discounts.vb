' Runs caller-supplied SQL for four discount reports and turns each result row into a typed
' record. Every function follows one pattern: open a connection from ConnString(False), execute
' the query text as given, read rows asynchronously, map named columns through the OrDefault
' helpers, and collect the records into a list that becomes the task result. The columns each
' function reads must appear in the query's result set, so the SQL a caller passes has to match
' the function it calls. Any exception is passed to WriteErrorLog with the function's name, and
' the task then completes with Nothing instead of a list.
Imports Microsoft.VisualBasic
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers.ErrorLog
Imports SettingsHelpers.ConnectionString
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers

Partial Public Class StandardReports
    ''' <summary>
    ''' Builds one DiscountDefinitionsReportInfo per row, covering rule settings such as method,
    ''' amount, calculation, date and time windows, order minimum, order type and per-ticket limits.
    ''' A query that yields no rows gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Async Function DiscountDefinitionsReport(ByVal sql As String) _
        As Task(Of IEnumerable(Of DiscountDefinitionsReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountDefinitionsReportInfo)
            ' ConnString(False) selects the connection string, and every report in this class
            ' passes the same argument.
            Using connection = New SqlConnection(ConnString(False))
                ' Open is synchronous, so the calling thread blocks until the connection is up;
                ' only the execute and read steps are awaited.
                connection.Open()
                Using command = New SqlCommand(sql, connection)
                    ' Columns are looked up by name, so a query that lacks any name read below
                    ' makes reader.Item throw. The whole call then ends in the Catch, and no
                    ' partial list is returned.
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        While Await reader.ReadAsync
                            Dim record = New DiscountDefinitionsReportInfo
                            With record
                                .DiscountId = IntOrDefault(reader.Item("DiscountId"), 0)
                                .DiscountName = StringOrDefault(reader.Item("DiscountName"), "")
                                .Method = IntOrDefault(reader.Item("Method"), 0)
                                .Amount = DoubleOrDefault(reader.Item("Amount"), 0D)
                                .Calculation = IntOrDefault(reader.Item("Calculation"), 0)
                                .Disable = BoolOrDefault(reader.Item("Disable"), False)
                                ' Now is read again for each row and for each of these four
                                ' fields. Fallback values on one record can therefore differ by a
                                ' few ticks and change from run to run.
                                .StartDate = DateOrDefault(reader.Item("StartDate"), Microsoft.VisualBasic.DateAndTime.Now)
                                .EndDate = DateOrDefault(reader.Item("EndDate"), Microsoft.VisualBasic.DateAndTime.Now)
                                .StartTime = DateOrDefault(reader.Item("StartTime"), Microsoft.VisualBasic.DateAndTime.Now)
                                .EndTime = DateOrDefault(reader.Item("EndTime"), Microsoft.VisualBasic.DateAndTime.Now)
                                .OrderMinimum = DoubleOrDefault(reader.Item("OrderMinimum"), 0D)
                                .OrderTypeId = IntOrDefault(reader.Item("OrderTypeId"), 0)
                                .IdenticalDiscountsPerTicket = IntOrDefault(reader.Item("IdenticalDiscountsPerTicket"), 0)
                                .ItemsPerTicket = IntOrDefault(reader.Item("ItemsPerTicket"), 0)
                                .AllowOtherDiscounts = BoolOrDefault(reader.Item("AllowOtherDiscounts"), False)
                            End With
                            reportInfo.Add(record)
                        End While
                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                        ' Return sits inside the Using blocks, so their disposal still runs as
                        ' control leaves, and the task result is the filled list.
                        Return reportInfo
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' After logging, execution falls off the end of the function, so the awaited result is
            ' Nothing. Callers must check for Nothing as well as for an empty list.
            WriteErrorLog(ex, "DiscountDefinitionsReport")
        End Try
    End Function


    ''' <summary>
    ''' Reads one row per discounted ticket: ticket id, time stamp, user name, discount name and
    ''' total amount. The connection, read and failure flow is the same as in
    ''' DiscountDefinitionsReport.
    ''' </summary>
    Public Shared Async Function DiscountDetailsReport(ByVal sql As String) As Task(Of IEnumerable(Of DiscountDetailsReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountDetailsReportInfo)
            Using connection = New SqlConnection(ConnString(False))
                connection.Open()
                Using command = New SqlCommand(sql, connection)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        While Await reader.ReadAsync
                            Dim record = New DiscountDetailsReportInfo
                            With record
                                .TicketId = IntOrDefault(reader.Item("TicketId"), 0)
                                ' A missing time stamp falls back to the moment the row is read,
                                ' not to a fixed date.
                                .TimeDateStamp = DateOrDefault(reader.Item("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                                .UserName = StringOrDefault(reader.Item("UserName"), "")
                                .DiscountName = StringOrDefault(reader.Item("DiscountName"), "")
                                .TotalAmount = DoubleOrDefault(reader.Item("TotalAmount"), 0D)
                            End With
                            reportInfo.Add(record)
                        End While
                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                        Return reportInfo
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The log entry carries this report's name, so a failure can be traced to this
            ' function rather than to its siblings.
            WriteErrorLog(ex, "DiscountDetailsReport")
        End Try
    End Function


    ''' <summary>
    ''' Reads the same ticket-level fields as DiscountDetailsReport except DiscountName. The query
    ''' needs only TicketId, TimeDateStamp, UserName and TotalAmount, and any extra columns are
    ''' ignored.
    ''' </summary>
    Public Shared Async Function OneTimeDiscountsReport(ByVal sql As String) _
        As Task(Of IEnumerable(Of OneTimeDiscountsReportInfo))
        Try
            Dim reportInfo = New List(Of OneTimeDiscountsReportInfo)
            Using connection = New SqlConnection(ConnString(False))
                connection.Open()
                Using command = New SqlCommand(sql, connection)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        While Await reader.ReadAsync
                            Dim record = New OneTimeDiscountsReportInfo
                            With record
                                .TicketId = IntOrDefault(reader.Item("TicketId"), 0)
                                .TimeDateStamp = DateOrDefault(reader.Item("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                                .UserName = StringOrDefault(reader.Item("UserName"), "")
                                .TotalAmount = DoubleOrDefault(reader.Item("TotalAmount"), 0D)
                            End With
                            reportInfo.Add(record)
                        End While
                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                        Return reportInfo
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' As in the other reports, a failure is logged and the task result is Nothing.
            WriteErrorLog(ex, "OneTimeDiscountsReport")
        End Try
    End Function


    ''' <summary>
    ''' Expects pre-aggregated rows, one per discount name, with the sum and count columns already
    ''' computed by the SQL. This code only copies those values and totals nothing itself.
    ''' </summary>
    Public Shared Async Function DiscountSummaryReport(ByVal sql As String) As Task(Of IEnumerable(Of DiscountSummaryReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountSummaryReportInfo)
            Using connection = New SqlConnection(ConnString(False))
                connection.Open()
                Using command = New SqlCommand(sql, connection)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        While Await reader.ReadAsync
                            Dim record = New DiscountSummaryReportInfo
                            With record
                                .DiscountName = StringOrDefault(reader.Item("DiscountName"), "")
                                .SumOfTotalAmount = DoubleOrDefault(reader.Item("SumOfTotalAmount"), 0D)
                                ' The count and the item sum both go through IntOrDefault, while
                                ' the amount sum goes through DoubleOrDefault. The query's
                                ' aggregate columns must therefore convert to those types.
                                .CountOfTicketId = IntOrDefault(reader.Item("CountOfTicketId"), 0)
                                .SumOfTotalItems = IntOrDefault(reader.Item("SumOfTotalItems"), 0)
                            End With
                            reportInfo.Add(record)
                        End While
                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                        ' The list keeps the row order of the query, so any sorting of discounts
                        ' must come from the SQL.
                        Return reportInfo
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Logs under this report's name, so error log entries can be traced to the function
            ' that failed.
            WriteErrorLog(ex, "DiscountSummaryReport")
        End Try
    End Function

End Class
