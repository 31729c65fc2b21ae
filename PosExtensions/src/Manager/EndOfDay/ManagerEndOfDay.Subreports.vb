' Builds three sections of the end-of-day text report, plus a helper that pads strings and a small
' result holder with text and total. Each report function runs its own query on a new SQL Server
' connection and reads only rows that are neither void nor archived. If rows come back, it writes
' a translated header, one line per row pairing a label with a currency amount, a rule line, and
' the total of the amounts it printed. With no rows, or on any error, it returns an empty string,
' and errors are logged first, so a failing or empty section adds nothing to the combined report.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    ''' <summary>
    ''' This sub pads the right of an expense line out to the desired length.
    ''' </summary>
    ''' <param name="stringToPad">Text to pad.</param>
    ''' <param name="requiredLength">Desired length.</param>
    ''' <returns>Padded string.</returns>
    '''<exclude/>
    Private Shared Function PadChars(ByVal stringToPad As String, ByVal requiredLength As Integer) As String

        ' The loop adds one space per missing character, so "Tips" padded to 10 gets six spaces
        ' and becomes "Tips      ". If the text is already at least requiredLength long, Needed is
        ' zero or negative, the loop never runs, and the text comes back unchanged and is never
        ' cut short.
        Try
            Dim tmpString As String = stringToPad
            ' Len returns 0 for Nothing, so a Nothing input padded to 3 comes back as three
            ' spaces.
            Dim Needed As Integer = requiredLength - Len(tmpString)
            For i As Integer = 1 To Needed
                tmpString &= " "
            Next
            Return tmpString
        Catch ex As Exception
            ' On failure the caller still gets the original text, without padding, rather than an
            ' exception.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return stringToPad
        End Try

    End Function

    ''' <summary>
    ''' Holds results of several end of day reports which can be inclusive of the complete report, or
    ''' the total value of the report for charting purposes.
    ''' </summary>
    Public Class ReportResult
        ''' <summary>
        ''' Gets or sets the text report.
        ''' </summary>
        ''' <returns>Complete report as a string value.</returns>
        ''' <remarks>Only populated on request for report.</remarks>
        Public Property ReportText As String

        ''' <summary>
        ''' Report total based on desired report date parameters.
        ''' </summary>
        ''' <returns>Report total value.</returns>
        Public Property Total As Double
    End Class
    ''' <summary>
    '''  Generates a report of the Cash Paid Out vendors and total amount.
    ''' </summary>
    ''' <returns>Report String</returns>
    Private Shared Async Function CashPaidOutReport() As Task(Of String)
        Try
            ' In call-center mode this section is skipped before any database work is done.
            If StartupParameters.IsCallCenter() Then Return String.Empty
            Dim mReturn As String = String.Empty

            Dim tmpSQL As String = "SELECT PaidOutVendors.PaidOutVendor, PaidOutTransactions.PaidOutAmount "
            tmpSQL &= "FROM PaidOutTransactions INNER JOIN PaidOutVendors ON PaidOutTransactions.PaidOutVendorId = PaidOutVendors.PaidOutVendorId "
            tmpSQL &= "WHERE (((PaidOutTransactions.Void)=0) AND ((PaidOutTransactions.Archived)=0));"
            Dim mTotal As Double = 0

            Using cnSQL As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cnSQL.Open()
                Dim cmd As New SqlClient.SqlCommand(tmpSQL, cnSQL)
                Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync

                    ' The header and totals are only written when the query returns rows, so an
                    ' empty result leaves this section out of the report.
                    If rdr.HasRows = True Then
                        Dim tmpRptLine As String = mReturn
                        mReturn &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.Manager, "CASH PAID OUT SUMMARY")) & vbCr
                        Do While Await rdr.ReadAsync = True
                            ' A NULL amount makes CDbl throw, and the catch below then drops the
                            ' whole section. The total is built from the same values that are
                            ' printed, so it always matches the listed lines.
                            mTotal += CDbl(rdr.Item("PaidOutAmount"))
                            tmpRptLine = "   " & CType(rdr.Item("PaidOutVendor"), String)
                            mReturn &= MiniReportFormat.ExpandLineRpt(tmpRptLine, FormatCurrency(rdr.Item("PaidOutAmount"))) & vbCr
                        Loop
                        ' The rule and the total use an empty label, so they line up under the
                        ' amount column.
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, (FormatCurrency(mTotal)))
                        mReturn &= vbCr
                    End If

                    cmd.Dispose()

                    rdr.Close()
                    cnSQL.Close()
                    cnSQL.Dispose()

                    ' Returning inside the Using blocks still disposes the reader and the
                    ' connection on the way out.
                    Return mReturn
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    '''  Generates a report of discounts (purchases with a discount applied).
    ''' </summary>
    ''' <returns>Report String</returns>
    Private Shared Async Function OrderDiscountsReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim mReturn As String = String.Empty

            Dim tmpOrdSQL As String = "SELECT Tickets.TicketId, DiscountsLog.DiscountId, DiscountsLog.TotalAmount FROM Tickets INNER JOIN DiscountsLog ON Tickets.TicketId = DiscountsLog.TicketId "
            ' Rows with DiscountId 88888 are excluded from this summary.
            tmpOrdSQL &= " WHERE (Tickets.Void=0) AND (Tickets.Archived=0) And (DiscountsLog.DiscountId<>88888)"
            ' When scheduled orders are excluded, a delayed ticket counts only after it is
            ' settled. DelayOrder=1 with Settled=0 is left out, while DelayOrder=1 with Settled=1
            ' is kept. Tickets that are not delayed always count.
            If includeScheduledOrders = False Then
                tmpOrdSQL &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If

            Dim mTotal As Double = 0

            Using cnSQL As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cnSQL.Open()
                Dim cmd As New SqlClient.SqlCommand(tmpOrdSQL, cnSQL)
                Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                    If rdr.HasRows = True Then
                        Dim tmpRptLine As String = mReturn
                        mReturn &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.Manager, "FIXED DISCOUNTS SUMMARY")) & vbCr
                        ' Rows are not grouped, so each discount log entry gets its own line. A
                        ' ticket with two discounts appears twice, and each line carries its
                        ' ticket number after "#".
                        Do While Await rdr.ReadAsync = True
                            mTotal += CDbl(rdr.Item("TotalAmount"))
                            tmpRptLine = mReturn
                            ' DiscountNameFromId is awaited once per row, so a long discount log
                            ' means one name lookup per line.
                            mReturn &= MiniReportFormat.ExpandLineRpt(
                                        "   " & Await DiscountNameFromId(CType(rdr.Item("DiscountId"), Integer)) & " #" & CType(rdr.Item("TicketId"), String),
                                        FormatCurrency(rdr.Item("TotalAmount"))) & vbCr
                        Loop
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, (FormatCurrency(mTotal)))
                        mReturn &= vbCr
                    End If

                    cmd.Dispose()

                    rdr.Close()
                    cnSQL.Close()
                    cnSQL.Dispose()

                    Return mReturn
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    '''  Generates a report of items with a pre-tax discount applied.
    ''' </summary>
    ''' <returns>Report String</returns>
    Private Shared Async Function ItemDiscountsPreTaxReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim mReturn As String = String.Empty

            ' Amounts are summed per discount name, so items on several tickets share one line.
            ' Two items named "Senior" at 1.50 and 2.00 print as a single 3.50 line.
            Dim tmpOrdSQL As String = "Select Sum(TicketDetails.PreTaxDiscountAmount) As TotalAmount, TicketDetails.PreTaxDiscountName "
            tmpOrdSQL &= "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketId "
            ' Only positive pre-tax discounts are read, so zero or negative amounts never reach
            ' the report.
            tmpOrdSQL &= "Where (Tickets.Void=0) And (Tickets.Archived=0) And (TicketDetails.PreTaxDiscountAmount>0) "
            If includeScheduledOrders = False Then
                tmpOrdSQL &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If

            ' The Group By clause has to stay at the end, after the optional scheduled-order
            ' filter, or the appended WHERE condition would produce invalid SQL. Lines come out
            ' sorted by discount name.
            tmpOrdSQL &= "Group By TicketDetails.PreTaxDiscountName Order By TicketDetails.PreTaxDiscountName"

            Dim mTotal As Double = 0

            Using cnSQL As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cnSQL.Open()
                Dim cmd As New SqlClient.SqlCommand(tmpOrdSQL, cnSQL)
                Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                    If rdr.HasRows = True Then
                        Dim tmpRptLine As String = mReturn
                        mReturn &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.Manager, "PRETAX ITEM DISCOUNTS SUMMARY")) & vbCr
                        Do While Await rdr.ReadAsync = True
                            ' Each group holds at least one positive amount because of the filter,
                            ' so this sum is never NULL.
                            Dim mAmount As Double = CDbl(rdr.Item("TotalAmount"))
                            mTotal += mAmount
                            tmpRptLine = "   " & CType(rdr.Item("PreTaxDiscountName"), String)
                            mReturn &= MiniReportFormat.ExpandLineRpt(tmpRptLine, FormatCurrency(mAmount)) & vbCr
                        Loop
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                        mReturn &= MiniReportFormat.ExpandLineRpt(String.Empty, (FormatCurrency(mTotal)))
                        mReturn &= vbCr
                    End If

                    cmd.Dispose()

                    rdr.Close()
                    cnSQL.Close()
                    cnSQL.Dispose()

                    Return mReturn
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
