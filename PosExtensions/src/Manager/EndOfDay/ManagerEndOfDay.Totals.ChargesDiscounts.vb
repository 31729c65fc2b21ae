' Computes end-of-day totals from the Tickets table: summed delivery charges, summed gratuities,
' summed discounts drawn from DiscountsLog, and a count of unsettled tickets. Each function opens
' its own SqlConnection from ConnectionString.ConnString(False), runs its query, reads the
' aggregate, then disposes the command and closes the reader and connection. The three totals
' share one ticket filter (not archived, settled and not voided) and append an extra DelayOrder
' clause only when the caller passes False for including scheduled orders. On any exception each
' function logs through ErrorLog.WriteErrorLog and returns Nothing, which for Double and Integer
' is zero.
Option Explicit On

Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports SettingsHelpers


Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    ''' <summary>
    ''' Returns the total DeliveryCharge over qualifying tickets; the aggregate query yields a
    ''' single row, so the read loop runs once.
    ''' </summary>
    Private Shared Async Function EndOfDayDeliveryCharges(ByVal endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)

        Try

            Dim sQuery As String = String.Empty
            Dim sumOfDeliveryCharges As Double = 0.0

            sQuery = "SELECT Sum([DeliveryCharge]) AS SumOfDeliveryCharges FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"

            If endOfDayIncludeScheduledOrders = False Then sQuery &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "

            Dim oConn As New SqlConnection(ConnectionString.ConnString(False))
            oConn.Open()


            Dim oComm As New SqlCommand(sQuery, oConn)

            Dim reader As SqlDataReader = Await oComm.ExecuteReaderAsync()

            While Await reader.ReadAsync

                ' SUM over zero matching tickets gives NULL, so 0.0 is passed as the fallback for
                ' that case.
                sumOfDeliveryCharges = DbHelpers.DoubleOrDefault(reader("SumOfDeliveryCharges"), 0.0)

            End While

            oComm.Dispose()

            reader.Close()
            oConn.Close()
            oConn.Dispose()


            Return sumOfDeliveryCharges

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes: it first buffers the IDs of qualifying tickets, then for each ID opens
    ''' a fresh connection and adds that ticket's DiscountsLog total. For example, tickets 5 and 9
    ''' logging 2.50 and 1.00 yield 3.50.
    ''' </summary>
    Private Shared Async Function EndOfDayFixedDiscounts(ByVal endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)

        Try

            Dim sQuery As String = String.Empty
            Dim sumOfFixedDiscounts As Double = 0.0

            Dim ticketIds As New List(Of Integer)

            sQuery = "SELECT TicketId From Tickets Where (Tickets.Archived=0) And (Tickets.Settled<>0) And (Tickets.Void=0)"

            If endOfDayIncludeScheduledOrders = False Then sQuery &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "

            Dim oConn As New SqlConnection(ConnectionString.ConnString(False))
            oConn.Open()


            Dim oComm As New SqlCommand(sQuery, oConn)

            Dim reader As SqlDataReader = Await oComm.ExecuteReaderAsync()

            While Await reader.ReadAsync

                ticketIds.Add(CInt(reader("TicketId")))

            End While

            oComm.Dispose()

            reader.Close()
            oConn.Close()
            oConn.Dispose()


            ' The first reader and connection are already closed here, so each per-ticket query
            ' runs on its own connection.
            For Each ticketId As Integer In ticketIds

                ' Grouping by the single TicketId returns at most one row; a ticket with no log
                ' entries returns no row and adds nothing.
                sQuery = "Select Sum(TotalAmount) As TotalAmount From DiscountsLog Where TicketId = @TicketId Group By TicketId"

                oConn = New SqlConnection(ConnectionString.ConnString(False))
                oConn.Open()


                oComm = New SqlCommand(sQuery, oConn)
                oComm.Parameters.AddWithValue("@TicketId", ticketId)

                reader = Await oComm.ExecuteReaderAsync()

                While Await reader.ReadAsync

                    sumOfFixedDiscounts += reader("TotalAmount")

                End While

                oComm.Dispose()

                reader.Close()
                oConn.Close()
                oConn.Dispose()

            Next

            Return sumOfFixedDiscounts

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same query shape as the delivery-charge total, summing GratuityAmount instead.
    ''' </summary>
    Private Shared Async Function EndOfDayGratuities(ByVal endOfDayIncludeScheduledOrders As Boolean) As Task(Of Double)

        Try

            Dim sQuery As String = String.Empty
            Dim sumOfGratuities As Double = 0.0

            sQuery = "SELECT Sum([GratuityAmount]) AS SumOfGratuities FROM Tickets WHERE (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"

            If endOfDayIncludeScheduledOrders = False Then sQuery &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "

            Dim oConn As New SqlConnection(ConnectionString.ConnString(False))
            oConn.Open()


            Dim oComm As New SqlCommand(sQuery, oConn)

            Dim reader As SqlDataReader = Await oComm.ExecuteReaderAsync()

            While Await reader.ReadAsync

                sumOfGratuities = DbHelpers.DoubleOrDefault(reader("SumOfGratuities"), 0.0)

            End While

            oComm.Dispose()

            reader.Close()
            oConn.Close()
            oConn.Dispose()


            Return sumOfGratuities

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counts unsettled, non-void tickets that are not delayed orders; unlike the totals, it
    ''' ignores Archived and takes no scheduled-order flag. COUNT always returns one row, which is
    ''' zero when nothing matches.
    ''' </summary>
    Private Shared Async Function EndOfDayOpenTicketsCount() As Task(Of Integer)
        Try

            Dim sQuery As String = String.Empty
            Dim countOfOpenTickets As Integer = 0

            sQuery = "SELECT Count(TicketId) AS CountOfTicketId FROM Tickets WHERE (Tickets.Settled=0) AND (Tickets.Void=0) And (DelayOrder=0)"

            Dim oConn As New SqlConnection(ConnectionString.ConnString(False))
            oConn.Open()
            Dim oComm As New SqlCommand(sQuery, oConn)

            Dim reader As SqlDataReader = Await oComm.ExecuteReaderAsync()

            While Await reader.ReadAsync

                countOfOpenTickets = DbHelpers.IntOrDefault(reader("CountOfTicketId"), 0)

            End While

            oComm.Dispose()

            reader.Close()
            oConn.Close()
            oConn.Dispose()

            Return countOfOpenTickets

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
