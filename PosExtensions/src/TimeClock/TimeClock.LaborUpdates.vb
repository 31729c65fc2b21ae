' Computes labor and tip-declaration figures from the TimeSheet and Tickets tables.
' TipDeclarationOrdersTotal sums qualifying ticket totals for one user. UpdateTimeSheetLabor picks
' either one time sheet or every open paid shift and passes each to UpdateTimeSheetLaborCost. That
' method splits the worked hours into regular time and two overtime bands, prices them from the
' hourly pay, and writes the result back. UpdateTimeSheetRecord overwrites a time sheet's editable
' fields, and each method catches and logs its own exceptions instead of throwing.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Utilities
Imports LormeTia
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Namespace TimeClock
Partial Public Class TimeClock

    ''' <summary>
    ''' Returns the combined ticket total that counts toward a user's minimum tip declaration, or
    ''' 0.0 when an exception is logged, so callers cannot tell a failure from no sales.
    ''' </summary>
    Public Shared Async Function TipDeclarationOrdersTotal(userId As Integer, vatTax As Boolean) As Task(Of Double)
        Try

            Dim totalOrdersSales As Double = 0.0

            ' The ticket total adds taxes, gratuity, delivery charge and surcharge and subtracts
            ' the discount. The tax terms must stay exactly as written here for the VAT removal
            ' further down to match.
            Dim sql As String = "Select Sum(Tickets.Subtotal + Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3 + Tickets.GratuityAmount - Tickets.Discount + " &
                "Tickets.DeliveryCharge + Tickets.SurchargeAmount) AS TicketTotal "
            sql &= "From Tickets Inner Join OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId "
            sql &= "Where "

            'Normal Ticket
            sql &= "((Tickets.Void = 0) And (Tickets.Archived = 0) and (Tickets.DelayOrder = 0) And (Tickets.UserId = @UserId) And " &
                    "(Tickets.DeliveryStatus = 0) And (OrderTypes.IncludeInMinimumTipDeclaration = 1)) "

            'Logic pulled over from Ticket Function GetTickets
            'Defines delayed order TICKETS to appear based on user configured settings
            sql &= "Or "
            ' A ticket qualifies in one of two ways: it is a non-delayed ticket with
            ' DeliveryStatus 0, or it is a delayed ticket whose DelayOrderDateTime has already
            ' passed. Both cases need the ticket to be neither void nor archived and its order
            ' type to be flagged for tip declaration.
            sql &= "((Tickets.Void = 0) And (Tickets.Archived = 0) And (Tickets.DelayOrder <> 0) And (Tickets.UserId = @UserId) And (Tickets.DelayOrderDateTime <= GETDATE()) And (OrderTypes.IncludeInMinimumTipDeclaration = 1))"

            ' When VAT is used, tax is already inside the subtotal, so the three tax columns are
            ' removed from the SUM by plain text replacement.
            If vatTax Then
                sql = sql.Replace("+ Tickets.Tax1 + Tickets.Tax2 + Tickets.Tax3", String.Empty)
            End If

            Dim dr As SqlDataReader

            Dim cmd As SqlCommand
            Dim cn As SqlConnection

            cn = New SqlConnection(ConnectionString.ConnString(False))
            cn.Open()

            cmd = New SqlCommand(sql, cn)
            cmd.Parameters.AddWithValue("@UserId", userId)
            dr = Await cmd.ExecuteReaderAsync()

            ' The aggregate returns one row. When no ticket matches, the SUM is NULL and the 0.0
            ' default is supplied.
            Do While Await dr.ReadAsync()
                totalOrdersSales = Common.DbHelpers.DoubleOrDefault(dr("TicketTotal"), 0.0)
            Loop

            cmd.Dispose()
            dr.Close()
            cn.Close()
            cn.Dispose()

            Return totalOrdersSales
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' A timeSheetId of 0 means recalculate every open shift. Any other value recalculates only
    ''' that sheet.
    ''' </summary>
    Public Shared Async Function UpdateTimeSheetLabor(timeSheetId As Integer, overtimeHours1 As Double, overtimeHoursRate1 As Double,
                                           overtimeHours2 As Double, overtimeHoursRate2 As Double) As Task
        Try
            Dim strSql As String
            Dim cn As SqlConnection
            Dim cmd As SqlCommand
            Dim dr As SqlDataReader

            ' An open shift has no ShiftEnd, and sheets with no hourly pay are skipped because
            ' their cost would be zero.
            If timeSheetId = 0 Then
                strSql = "Select TimeSheetId From TimeSheet Where (HourlyPay>0) And (ShiftEnd Is Null)"

                cn = New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()

                cmd = New SqlCommand(strSql, cn)
                dr = Await cmd.ExecuteReaderAsync()

                Do While Await dr.ReadAsync()
                    ' Each recalculation opens its own connection, so the reader here stays open
                    ' while the updates run.
                    Await UpdateTimeSheetLaborCost(Convert.ToInt32(dr("TimeSheetId")), overtimeHours1, overtimeHoursRate1, overtimeHours2,
                                                   overtimeHoursRate2)
                Loop

                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            Else
                Await UpdateTimeSheetLaborCost(timeSheetId, overtimeHours1, overtimeHoursRate1, overtimeHours2,
                                               overtimeHoursRate2)
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' overtimeHours1 and overtimeHours2 are cumulative hour thresholds and the rates are pay
    ''' multipliers. Returns False if an exception was logged.
    ''' </summary>
    Public Shared Async Function UpdateTimeSheetLaborCost(timeSheetId As Integer, overtimeHours1 As Double, overtimeHoursRate1 As Double,
                                           overtimeHours2 As Double, overtimeHoursRate2 As Double) As Task(Of Boolean)
        Try
            Dim dtmShiftStart As Date
            Dim dtmShiftEnd As Date
            Dim dblHours As Double
            Dim dblRegHours As Double
            Dim dblOverTimeHours1 As Double
            Dim dblOverTimeHours1Total As Double
            Dim dblOverTimeHours2 As Double
            Dim dblOverTimeHours2Total As Double
            Dim dblLaborCost As Double
            Dim strSql As String
            Dim dblHourlyPay As Double
            Dim dr As SqlDataReader
            Dim lTotalMinutesBreaks As Integer
            Dim clsBreaksManual As List(Of TimeSheetBreak)
            Dim recCashRegListManual As TimeSheetBreak

            'Determine Hours Worked
            dblOverTimeHours1Total = overtimeHours1
            ' This is the width of the second band. For example, thresholds of 8 and 12 give 4
            ' hours at the first overtime rate.
            dblOverTimeHours2Total = overtimeHours2 - overtimeHours1
            Dim deductBreaks = Await MiscUtilities.GetNumeric("TimeClockDeductBreaks", 0.0)

            clsBreaksManual = Await TimeClock.GetTimeSheetBreaks(timeSheetId)
            lTotalMinutesBreaks = 0

            ' Break minutes are subtracted only when the TimeClockDeductBreaks setting is nonzero.
            ' A break with no end is counted up to the current time.
            If Not deductBreaks = 0 Then
                For Each recCashRegListManual In clsBreaksManual
                    lTotalMinutesBreaks = lTotalMinutesBreaks + DateDiff("n", recCashRegListManual.BreakStart,
                        If(recCashRegListManual.BreakEnd, Now))
                Next
            End If

            strSql = "Select ShiftStart, ShiftEnd, HourlyPay From TimeSheet Where TimeSheetId=@TimeSheetId"

            Dim cn = New SqlConnection(ConnectionString.ConnString(False))
            cn.Open()

            Dim cmd = New SqlCommand(strSql, cn)
            cmd.Parameters.AddWithValue("@TimeSheetId", timeSheetId)
            dr = Await cmd.ExecuteReaderAsync()

            Do While Await dr.ReadAsync()
                dblHourlyPay = Common.DbHelpers.DoubleOrDefault(dr("HourlyPay"), 0.0)
                ' A missing start or end falls back to Now, so an open shift is measured up to the
                ' current moment.
                dtmShiftStart = Common.DbHelpers.DateOrDefault(dr("ShiftStart"), Now)
                dtmShiftEnd = Common.DbHelpers.DateOrDefault(dr("ShiftEnd"), Now)
                dblHours = DateDiff("n", dtmShiftStart, dtmShiftEnd) / 60.0
                dblRegHours = dblHours - lTotalMinutesBreaks / 60.0

                ' Worked example: 14 hours, thresholds 8 and 12, pay 10, rates 1.5 and 2. Regular
                ' time is 8 hours and the first band is 6 hours, which is then capped at 4,
                ' leaving 2 hours in the second band. The cost is 80 + 60 + 40 = 180.
                If dblOverTimeHours1Total > 0.0 Then
                    If dblHours > dblOverTimeHours1Total Then
                        dblRegHours = dblOverTimeHours1Total
                        dblOverTimeHours1 = dblHours - dblRegHours
                    End If

                    ' Hours above both thresholds spill into the second overtime band only when
                    ' that band has a positive width.
                    If dblOverTimeHours2Total > 0.0 AndAlso dblOverTimeHours1 > dblOverTimeHours2Total Then
                        dblOverTimeHours1 = dblOverTimeHours2Total
                        dblOverTimeHours2 = dblHours - dblOverTimeHours1Total - dblOverTimeHours2Total
                    End If

                    dblLaborCost = dblHourlyPay * dblRegHours
                    dblLaborCost = dblLaborCost + (dblHourlyPay * overtimeHoursRate1 * dblOverTimeHours1)
                    dblLaborCost = dblLaborCost + (dblHourlyPay * overtimeHoursRate2 * dblOverTimeHours2)
                Else
                    dblRegHours = dblHours
                    dblLaborCost = dblHourlyPay * dblRegHours
                End If
            Loop

            cmd.Dispose()
            dr.Close()
            cn.Close()
            cn.Dispose()

            ' Values are rounded to two decimals. If no row was read, zeros are written.
            strSql = "Update TimeSheet Set OTHours1=" & Str(FormatNumber(dblOverTimeHours1, 2)) & ", OTHours2=" & Str(FormatNumber(dblOverTimeHours2, 2))
            strSql = strSql & ", LaborCost=" & Str(FormatNumber(dblLaborCost, 2)) & " Where TimeSheetId=" & timeSheetId

            Await mAdo.SqlExecuteAsync(strSql)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the sheet's editable fields with the record's values and returns False when an
    ''' exception is logged.
    ''' </summary>
    Public Shared Async Function UpdateTimeSheetRecord(timeSheetRecord As TimeSheet) As Task(Of Boolean)
        Try
            Dim strSql As String

            strSql = "Update TimeSheet Set "
            strSql &= "PermissionId = " & timeSheetRecord.PermissionId.ToString() & ", "
            strSql &= "ShiftStart = '" + PosExtensions.Utilities.DateTimeHelpers.StandardDate(timeSheetRecord.ShiftStart) + "', "
            strSql &= "ShiftEnd = '" + PosExtensions.Utilities.DateTimeHelpers.StandardDate(timeSheetRecord.ShiftEnd) + "', "
            ' If CashDrawerId has no value, Value throws, and the method returns False without
            ' updating anything.
            strSql &= "CashDrawerId = " & timeSheetRecord.CashDrawerId.Value.ToString() & ", "
            strSql &= "GratuitiesCash = " & Str(timeSheetRecord.GratuitiesCash) & ", "
            ' CInt(True) is -1 in Visual Basic, so Math.Abs stores 1 for clocked out and 0
            ' otherwise.
            strSql &= "IsClockedOut = " & Math.Abs(CInt(timeSheetRecord.IsClockedOut)).ToString() & " "
            strSql &= "Where TimeSheetID = " & timeSheetRecord.TimeSheetID.ToString()

            Await mAdo.SqlExecuteAsync(strSql)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
