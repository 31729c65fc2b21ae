Imports Microsoft.VisualBasic
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers.ErrorLog
Imports SettingsHelpers.ConnectionString
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers

Partial Public Class StandardReports
    ''' <summary>
    ''' Runs the given query text as is and maps each row to one record. The result set must contain
    ''' every column read below, or reader.Item throws and the whole report is lost.
    ''' </summary>
    Public Shared Async Function DiscountDefinitionsReport(ByVal sql As String) _
        As Task(Of IEnumerable(Of DiscountDefinitionsReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountDefinitionsReportInfo)
            Dim connection = New SqlConnection(ConnString(False))
            connection.Open()
            Dim command = New SqlCommand(sql, connection)
            ' A query that returns no rows gives an empty list, not Nothing.
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                Dim record = New DiscountDefinitionsReportInfo
                With record
                    .DiscountId = IsIntNullOrEmpty(reader.Item("DiscountId"), 0)
                    .DiscountName = IsStringNullOrEmpty(reader.Item("DiscountName"), "")
                    .Method = IsIntNullOrEmpty(reader.Item("Method"), 0)
                    .Amount = IsDoubleNullOrEmpty(reader.Item("Amount"), 0D)
                    .Calculation = IsIntNullOrEmpty(reader.Item("Calculation"), 0)
                    .Disable = IsBoolNullOrEmpty(reader.Item("Disable"), False)
                    ' A null date becomes the time that row is read, not a fixed marker. Rows with
                    ' no start or end date show the current moment, and that moment can differ
                    ' from row to row.
                    .StartDate = IsDateNullOrEmpty(reader.Item("StartDate"), Microsoft.VisualBasic.DateAndTime.Now)
                    .EndDate = IsDateNullOrEmpty(reader.Item("EndDate"), Microsoft.VisualBasic.DateAndTime.Now)
                    .StartTime = IsDateNullOrEmpty(reader.Item("StartTime"), Microsoft.VisualBasic.DateAndTime.Now)
                    .EndTime = IsDateNullOrEmpty(reader.Item("EndTime"), Microsoft.VisualBasic.DateAndTime.Now)
                    .OrderMinimum = IsDoubleNullOrEmpty(reader.Item("OrderMinimum"), 0D)
                    .OrderTypeId = IsIntNullOrEmpty(reader.Item("OrderTypeId"), 0)
                    .IdenticalDiscountsPerTicket = IsIntNullOrEmpty(reader.Item("IdenticalDiscountsPerTicket"), 0)
                    .ItemsPerTicket = IsIntNullOrEmpty(reader.Item("ItemsPerTicket"), 0)
                    .AllowOtherDiscounts = IsBoolNullOrEmpty(reader.Item("AllowOtherDiscounts"), False)
                End With
                reportInfo.Add(record)
            End While
            ' This cleanup runs only on the success path. The reader is closed before the
            ' connection, so no open reader is left on it.
            command.Dispose()
            reader.Close()
            connection.Close()
            connection.Dispose()
            Return reportInfo
        Catch ex As Exception
            ' Any failure, including a missing column, is logged, and control then falls out of
            ' the Try. The awaited result is Nothing rather than an empty list, so callers must
            ' check for Nothing.
            WriteErrorLog(ex, "DiscountDefinitionsReport")
        End Try
    End Function


    ''' <summary>
    ''' Follows the same flow as DiscountDefinitionsReport. A missing TimeDateStamp defaults to the
    ''' time the row is read.
    ''' </summary>
    Public Shared Async Function DiscountDetailsReport(ByVal sql As String) As Task(Of IEnumerable(Of DiscountDetailsReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountDetailsReportInfo)
            Dim connection = New SqlConnection(ConnString(False))
            connection.Open()
            Dim command = New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                Dim record = New DiscountDetailsReportInfo
                With record
                    .TicketId = IsIntNullOrEmpty(reader.Item("TicketId"), 0)
                    .TimeDateStamp = IsDateNullOrEmpty(reader.Item("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserName = IsStringNullOrEmpty(reader.Item("UserName"), "")
                    .DiscountName = IsStringNullOrEmpty(reader.Item("DiscountName"), "")
                    .TotalAmount = IsDoubleNullOrEmpty(reader.Item("TotalAmount"), 0D)
                End With
                reportInfo.Add(record)
            End While
            command.Dispose()
            reader.Close()
            connection.Close()
            connection.Dispose()
            Return reportInfo
        Catch ex As Exception
            ' The tag passed to the log names which report failed. The result here is also
            ' Nothing.
            WriteErrorLog(ex, "DiscountDetailsReport")
        End Try
    End Function


    Public Shared Async Function OneTimeDiscountsReport(ByVal sql As String) _
        As Task(Of IEnumerable(Of OneTimeDiscountsReportInfo))
        Try
            Dim reportInfo = New List(Of OneTimeDiscountsReportInfo)
            Dim connection = New SqlConnection(ConnString(False))
            connection.Open()
            Dim command = New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                Dim record = New OneTimeDiscountsReportInfo
                With record
                    .TicketId = IsIntNullOrEmpty(reader.Item("TicketId"), 0)
                    .TimeDateStamp = IsDateNullOrEmpty(reader.Item("TimeDateStamp"), Microsoft.VisualBasic.DateAndTime.Now)
                    .UserName = IsStringNullOrEmpty(reader.Item("UserName"), "")
                    .TotalAmount = IsDoubleNullOrEmpty(reader.Item("TotalAmount"), 0D)
                End With
                reportInfo.Add(record)
            End While
            command.Dispose()
            reader.Close()
            connection.Close()
            connection.Dispose()
            Return reportInfo
        Catch ex As Exception
            WriteErrorLog(ex, "OneTimeDiscountsReport")
        End Try
    End Function


    ''' <summary>
    ''' Expects one row per discount, with the sums and counts already computed by the query. This
    ''' method does no summing itself.
    ''' </summary>
    Public Shared Async Function DiscountSummaryReport(ByVal sql As String) As Task(Of IEnumerable(Of DiscountSummaryReportInfo))
        Try
            Dim reportInfo = New List(Of DiscountSummaryReportInfo)
            Dim connection = New SqlConnection(ConnString(False))
            connection.Open()
            Dim command = New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                Dim record = New DiscountSummaryReportInfo
                With record
                    .DiscountName = IsStringNullOrEmpty(reader.Item("DiscountName"), "")
                    .SumOfTotalAmount = IsDoubleNullOrEmpty(reader.Item("SumOfTotalAmount"), 0D)
                    .CountOfTicketId = IsIntNullOrEmpty(reader.Item("CountOfTicketId"), 0)
                    .SumOfTotalItems = IsIntNullOrEmpty(reader.Item("SumOfTotalItems"), 0)
                End With
                reportInfo.Add(record)
            End While
            command.Dispose()
            reader.Close()
            connection.Close()
            connection.Dispose()
            Return reportInfo
        Catch ex As Exception
            WriteErrorLog(ex, "DiscountSummaryReport")
        End Try
    End Function

End Class
