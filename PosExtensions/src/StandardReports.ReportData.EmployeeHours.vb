' Runs caller-supplied SQL and turns each result row into a report record, passing zero, empty
' text or the current time as fallbacks for each column read. The two report functions share one
' shape: open a connection, stream rows with an async reader, map named columns into an info
' object and collect the objects in a list. The employee hours report also awaits TimeSheetBreaks
' and the TimeClockDeductBreaks setting for every row. It uses these to summarise breaks and
' optionally shorten the shift. Any exception is logged, and the caller gets Nothing instead of a
' list.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Utilities

Partial Public Class StandardReports

#Region "methods that return report data"

    ''' <summary>
    ''' The sql text runs exactly as given, so its result set must expose every column named below.
    ''' A missing column makes the reader indexer throw, which lands in the Catch and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Async Function OrderItemDiscountsReport(sql As String) As Task(Of IEnumerable(Of OrderItemDiscountsReportInfo))

        Try
            Dim customers As New List(Of OrderItemDiscountsReportInfo)

            Dim dr As SqlClient.SqlDataReader
            Using Cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Cn.Open()

                Using Cmd As New SqlClient.SqlCommand(sql, Cn)

                    dr = Await Cmd.ExecuteReaderAsync()

                    Dim discount As OrderItemDiscountsReportInfo

                    Do While Await dr.ReadAsync

                        ' TimeDateStamp falls back to Now, so a row without a stamp is reported as
                        ' if it happened at report time.
                        discount = New OrderItemDiscountsReportInfo With {
                            .Quantity = DoubleOrDefault(dr("Quantity"), 0),
                            .ItemId = IntOrDefault(dr("ItemId"), 0),
                            .ItemName = StringOrDefault(dr("ItemName"), ""),
                            .TicketId = IntOrDefault(dr("TicketId"), 0),
                            .TimeDateStamp = DateOrDefault(dr("TimeDateStamp"), Now),
                            .Price = DoubleOrDefault(dr("Price"), 0),
                            .PreTaxDiscountAmount = DoubleOrDefault(dr("PreTaxDiscountAmount"), 0),
                            .PreTaxDiscountType = IntOrDefault(dr("PreTaxDiscountType"), 0),
                            .PreTaxDiscountName = StringOrDefault(dr("PreTaxDiscountName"), ""),
                            .UserName = StringOrDefault(dr("UserName"), ""),
                            .PreTaxDiscountId = IntOrDefault(dr("PreTaxDiscountId"), 0),
                            .PreTaxDiscountUserId = IntOrDefault(dr("PreTaxDiscountUserId"), 0),
                            .LastName = StringOrDefault(dr("LastName"), ""),
                            .FirstName = StringOrDefault(dr("FirstName"), "")
                        }

                        customers.Add(discount)

                    Loop

                    ' The Using blocks dispose the command and connection on exit in any case,
                    ' including when an exception is thrown before these lines run.
                    Cmd.Dispose()

                    dr.Close()
                    Cn.Close()
                    Cn.Dispose()
                End Using
            End Using

            Return customers

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            ' Callers must tell Nothing (a failure) apart from an empty list (no rows).
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Builds an empty list whatever enabledOnly is; the function contains no Await, so its task
    ''' completes at once.
    ''' </summary>
    Public Shared Async Function CustomReportDefinitions(enabledOnly As Boolean) As Task(Of IEnumerable(Of ReportDefinitionInfo))

        Dim results As IEnumerable(Of ReportDefinitionInfo)

        Try

            results = New List(Of ReportDefinitionInfo)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            results = Nothing
        End Try

        Return results

    End Function

    ''' <summary>
    ''' Expects the same kind of query contract as the discounts report: every column read below
    ''' must be present in the result set.
    ''' </summary>
    Public Shared Async Function EmployeeHoursReport(sql As String) As Task(Of IEnumerable(Of EmployeeHoursReportInfo))

        Try

            Dim List As New List(Of EmployeeHoursReportInfo)
            Dim dr As SqlClient.SqlDataReader
            Dim t As EmployeeHoursReportInfo

            Using Cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                Cn.Open()

                Using Cmd As New SqlClient.SqlCommand(sql, Cn)

                    dr = Await Cmd.ExecuteReaderAsync()

                    Do While Await dr.ReadAsync
                        t = New EmployeeHoursReportInfo

                        With t

                            .TimeSheetId = IntOrDefault(dr("TimeSheetId"), 0)
                            .GratuitiesCash = DoubleOrDefault(dr("GratuitiesCash"), 0)
                            .GratuitiesNonCash = DoubleOrDefault(dr("GratuitiesNonCash"), 0)
                            .GratuitiesTotal = DoubleOrDefault(dr("GratuitiesTotal"), 0)
                            .TipableSales = DoubleOrDefault(dr("TipableSales"), 0)
                            .Permission = StringOrDefault(dr("Permission"), "")
                            .TimeSheetId = IntOrDefault(dr("TimeSheetId"), 0)
                            .UserId = IntOrDefault(dr("UserId"), 0)
                            .FirstName = StringOrDefault(dr("FirstName"), "")
                            .MiddleName = StringOrDefault(dr("MiddleName"), "")
                            .LastName = StringOrDefault(dr("LastName"), "")
                            .ShiftStart = DateOrDefault(dr("ShiftStart"), Now)
                            .ShiftEnd = DateOrDefault(dr("ShiftEnd"), Now)
                            .ShiftDuration = DoubleOrDefault(dr("ShiftDuration"), 0)
                            .HourlyPay = DoubleOrDefault(dr("HourlyPay"), 0)
                            .OtHours1 = DoubleOrDefault(dr("OTHours1"), 0)
                            .OtHours2 = DoubleOrDefault(dr("OTHours2"), 0)
                            .LaborCost = DoubleOrDefault(dr("LaborCost"), 0)

                            ' Relies on TimeSheetId having been filled above; this lookup is
                            ' awaited once per row while the main reader is still open.
                            Dim breaks As List(Of TimeSheetBreak) = Await StandardReports.TimeSheetBreaks(.TimeSheetId)

                            .BreaksCount = breaks.Count

                            Dim breaksTotal As Integer = 0

                            Dim breaksDesc As String = ""
                            Dim breakNum As Integer = 1

                            For Each tsb As TimeSheetBreak In breaks

                                ' DateDiff with "n" counts whole minutes. A break with no end is
                                ' measured up to Now. For example, 12:00 to 12:45 gives 45.
                                Dim breakTime As Integer = DateDiff("n", Convert.ToDateTime(tsb.BreakStart), If(tsb.BreakEnd, Now))

                                breaksTotal = breaksTotal + breakTime

                                ' Each break adds a numbered entry with its hours to two decimals,
                                ' so 45 minutes shows as 0.75 Hrs.
                                breaksDesc = breaksDesc & "(" & breakNum & ") " & Convert.ToDateTime(tsb.BreakStart).ToShortTimeString & " - " & Convert.ToDateTime(tsb.BreakEnd).ToShortTimeString & "  " & FormatNumber(breakTime / 60, 2) & " Hrs     "
                                breakNum = breakNum + 1

                            Next

                            ' Converts the minute total to hours with two decimals. For example,
                            ' breaks of 45 and 45 minutes give 90, shown as 1.50.
                            .BreaksDuration = FormatNumber(breaksTotal / 60, 2)
                            .BreaksDescription = If(.BreaksCount > 0, "Breaks: " & breaksDesc, "No breaks this shift")

                            ' Read again for every row, with False passed as the fallback.
                            Dim deduct = Await MiscUtilities.GetBool("TimeClockDeductBreaks", False)

                            If deduct Then
                                ' Subtracts the break hours from the shift duration. For example,
                                ' a shift of 8 with 1.50 of breaks becomes 6.5.
                                .ShiftDuration = .ShiftDuration - .BreaksDuration
                            End If

                        End With

                        List.Add(t)

                    Loop

                    Cmd.Dispose()

                    dr.Close()
                    Cn.Close()
                    Cn.Dispose()
                End Using
            End Using

            ' Rows appear in the order the query returned them.
            Return List

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

#End Region

End Class
