' Computes end-of-day figures from the Tickets table: the subtotal, surcharge and tax totals of
' settled, non-void, unarchived tickets, the count of scheduled tickets not yet settled, and the
' time of the last logged business-day close. Each shared method opens its own connection from
' ConnString(False), runs one query, reads the single result row and closes it, so the methods
' share no state and can be called in any order. The three money totals take the same flag and
' append the same DelayOrder clause when it is False. Every method logs exceptions through
' WriteErrorLog and returns a neutral value instead of throwing.
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Manager.EndOfDay
    Partial Public Class ManagerEndOfDay

        ''' <summary>
        ''' Get The Total Excluding Tax Of Orders
        ''' </summary>
        Private Shared Async Function EndOfDaySubtotal(endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)
            Try
                Dim retVal As Double = 0.0
                Dim command As SqlCommand
                Dim dr As SqlDataReader
                ' SUM over zero matching rows still yields one row, but its value is NULL, so the
                ' fallback passed to DoubleOrDefault decides the result for an empty day.
                Dim sql As String = "SELECT Sum(Tickets.Subtotal) AS SumOfSubtotal FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"
                ' The clause is appended only when the flag is False, so passing True leaves the
                ' base filter alone.
                If endOfDayIncludeScheduledOrders = False Then
                    sql &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If
                Dim con As New SqlConnection(ConnString(False))
                con.Open()
                command = New SqlCommand(sql, con)
                dr = Await command.ExecuteReaderAsync()
                ' An aggregate without GROUP BY returns exactly one row, so this loop runs once
                ' and retVal holds that row's value.
                Do While Await dr.ReadAsync
                    retVal = Common.DbHelpers.DoubleOrDefault(dr("SumOfSubtotal"), 0.0)
                Loop
                command.Dispose()
                dr.Close()
                con.Close()
                con.Dispose()
                Return retVal
            Catch ex As Exception
                WriteErrorLog(ex)
                ' A failed query returns 0.0, the same value as a day with no sales, so callers
                ' cannot tell the two apart.
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Get The Total Surcharges
        ''' </summary>
        Private Shared Async Function EndOfDaySurcharges(endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)
            Try
                Dim sql As String = String.Empty
                Dim retVal As Double = 0.0
                Dim dr As SqlDataReader
                Dim command As SqlCommand
                ' SurchargeAmount is summed under the same settled, non-void, unarchived filter as
                ' the subtotal, so the two totals cover the same tickets.
                sql = "SELECT Sum([SurchargeAmount]) AS SumOfSurcharges FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"
                If endOfDayIncludeScheduledOrders = False Then
                    sql &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If
                Dim con As New SqlConnection(ConnString(False))
                con.Open()
                command = New SqlCommand(sql, con)
                dr = Await command.ExecuteReaderAsync()
                Do While Await dr.ReadAsync
                    retVal = Common.DbHelpers.DoubleOrDefault(dr("SumOfSurcharges"), 0.0)
                Loop
                command.Dispose()
                dr.Close()
                con.Close()
                con.Dispose()
                Return retVal
            Catch ex As Exception
                WriteErrorLog(ex)
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Get Last End Of Day Run Date
        ''' </summary>
        Private Shared Async Function LastEndOfDay() As Task(Of String)
            Try
                Dim sql As String = String.Empty
                Dim retVal As String = String.Empty
                Dim dr As SqlDataReader
                Dim command As SqlCommand
                ' The log row with the highest LogId counts as the most recent close, whatever its
                ' TimeDateStamp holds.
                sql = "Select Top 1 TimeDateStamp From BusinessDayLog Order By LogId Desc"
                Dim con As New SqlConnection(ConnString(False))
                con.Open()
                command = New SqlCommand(sql, con)
                dr = Await command.ExecuteReaderAsync()
                ' An empty BusinessDayLog means no close has been recorded, so the translated
                ' "NEVER" text is shown instead of a time.
                If (dr.HasRows) Then
                    Do While Await dr.ReadAsync
                        ' The date part follows the current culture's short date, and the time
                        ' uses a 12-hour clock, so a stamp at 14:05 prints its time as 2:05 PM.
                        retVal = CDate(dr("TimeDateStamp")).ToShortDateString() & " " & Format(dr("TimeDateStamp"), "h:mm tt").ToString
                    Loop
                Else
                    retVal = Await _translations.TranStr(eScreenID.EndOfDayUtility, "NEVER")
                End If
                command.Dispose()
                dr.Close()
                con.Close()
                con.Dispose()
                Return retVal
            Catch ex As Exception
                WriteErrorLog(ex)
                ' A dash is returned on error, unlike the translated text for an empty log.
                Return "-"
            End Try
        End Function

        ''' <summary>
        ''' Get Total Tax
        ''' </summary>
        Private Shared Async Function EndOfDayTax(endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)
            Try
                Dim sql As String = String.Empty
                Dim retVal As Double = 0.0
                Dim command As SqlCommand
                Dim dr As SqlDataReader

                ' In SQL, if any of Tax1, Tax2 or Tax3 is NULL on a ticket, that ticket's sum is
                ' NULL and SUM skips it entirely.
                sql = "SELECT Sum([Tax1]+[Tax2]+[Tax3]) AS SumOfTax FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"
                If endOfDayIncludeScheduledOrders = False Then
                    sql &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If

                Dim con As New SqlConnection(ConnString(False))
                con.Open()
                command = New SqlCommand(sql, con)
                dr = Await command.ExecuteReaderAsync()
                Do While Await dr.ReadAsync
                    retVal = Common.DbHelpers.DoubleOrDefault(dr("SumOfTax"), 0.0)
                Loop
                command.Dispose()
                dr.Close()
                con.Close()
                con.Dispose()
                Return retVal
            Catch ex As Exception
                WriteErrorLog(ex)
                Return 0.0
            End Try
        End Function

        ''' <summary>
        ''' Get Number of Scheduled Orders
        ''' </summary>
        Private Shared Async Function EndOfDayScheduledOrdersCount() As Task(Of Integer)
            Try
                Dim sql As String = String.Empty
                Dim retVal As Integer = 0
                Dim dr As SqlDataReader
                Dim command As SqlCommand

                ' This counts tickets that are scheduled (DelayOrder<>0) but still unsettled, the
                ' opposite Settled condition to the money totals, and it ignores the
                ' include-scheduled flag.
                sql = "Select Count(TicketId) AS CountOfTicketId FROM Tickets Where (Archived=0) AND (Void=0) And (DelayOrder<>0 And Settled=0)"
                Dim con As New SqlConnection(ConnString(False))
                con.Open()
                command = New SqlCommand(sql, con)
                dr = Await command.ExecuteReaderAsync()
                Do While Await dr.ReadAsync
                    ' COUNT returns 0 rather than NULL when nothing matches, so the fallback only
                    ' matters for an unexpected value.
                    retVal = Common.DbHelpers.IntOrDefault(dr("CountOfTicketId"), 0)
                Loop
                command.Dispose()
                dr.Close()
                con.Close()
                con.Dispose()
                Return retVal
            Catch ex As Exception
                WriteErrorLog(ex)
                Return 0
            End Try
        End Function

    End Class
End Namespace
