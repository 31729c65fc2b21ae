' Computes two end-of-day totals straight from the database, limited to rows that are neither
' archived nor void: the number of tickets and the sum of cash paid out. Each function opens its
' own connection from ConnString(False), reads the single row an aggregate query returns, and logs
' any exception and returns 0. The ticket count applies the same scheduled-order filter as the
' surcharge total, so both cover the same set of tickets for a given flag.
Imports LormeTia
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports LormeTia.Enums
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay
#Region "Sales Totals"
    ''' <summary>
    ''' Return the Count of Order Receipts not yet Archived
    ''' </summary>
    Private Shared Async Function EndOfDayAllOrdersCount(endOfDayIncludeScheduledOrders As Boolean) As Task(Of Integer)
        Try
            Dim Cmd As String = String.Empty
            Dim CountOfReceipts As Integer = 0
            Cmd = "Select Count(Tickets.TicketId) AS CountOfTicketId FROM Tickets Where (Tickets.Archived=0) AND (Tickets.Void=0)"
            ' Delayed tickets are counted only once settled unless scheduled orders are included.
            If Not endOfDayIncludeScheduledOrders Then Cmd &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            Using CnRead As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                CnRead.Open()
                Dim CommandCountOfReceipts As New SqlCommand(Cmd, CnRead)
                Using RecCountOfReceipts As SqlDataReader = Await CommandCountOfReceipts.ExecuteReaderAsync
                    ' Count always yields one row, so an empty table gives 0 rather than no rows.
                    While Await RecCountOfReceipts.ReadAsync
                        CountOfReceipts = DbHelpers.IntOrDefault(RecCountOfReceipts("CountOfTicketId"), 0)
                    End While
                    CommandCountOfReceipts.Dispose()
                    RecCountOfReceipts.Close()
                    CnRead.Close()
                    CnRead.Dispose()
                End Using
            End Using
            Return CountOfReceipts
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Return the Total Cash Paid Out
    ''' </summary>
    Private Shared Async Function EndOfDayCashPaidOut() As Task(Of Double)
        Try
            ' Nothing converts to 0 for a Double, so a call center reports no paid-outs without
            ' touching the database.
            If StartupParameters.IsCallCenter Then Return Nothing
            Dim Cmd As String = String.Empty
            Dim TotalCashPaidOut As Double = 0
            Cmd = "SELECT Sum(PaidOutTransactions.PaidOutAmount) AS SumOfPaidOutAmount FROM PaidOutTransactions "
            Cmd &= "WHERE (PaidOutTransactions.Archived=0) AND (PaidOutTransactions.Void=0)"
            Using CnRead As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                CnRead.Open()
                Dim CommandPaidOut As New SqlCommand(Cmd, CnRead)
                Using RecPaidOut As SqlDataReader = Await CommandPaidOut.ExecuteReaderAsync
                    While Await RecPaidOut.ReadAsync
                        ' A NULL sum, as when no paid-out matches, goes to DoubleOrDefault with a
                        ' default of 0.
                        TotalCashPaidOut = DbHelpers.DoubleOrDefault(RecPaidOut("SumOfPaidOutAmount"), 0)
                    End While
                    CommandPaidOut.Dispose()
                    RecPaidOut.Close()
                    CnRead.Close()
                    CnRead.Dispose()
                End Using
            End Using
            Return TotalCashPaidOut
        Catch ex As Exception
            ' A failed query also returns 0, so callers cannot tell an error from an empty day.
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
#End Region

End Class
End Namespace
