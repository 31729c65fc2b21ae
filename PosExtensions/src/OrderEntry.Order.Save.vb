' Reads and updates ticket rows for order entry. Entity Framework queries on AppDBContext look up
' recent ticket and user ids, while SQL statements sent through mAdo.SqlExecuteAsync set flags on
' Tickets and BarTabs. SaveOrderEntityFramework unpacks a SubmitOrderDTO into SaveOrder's
' parameters. Each method catches exceptions and passes them to WriteErrorLog instead of throwing.
' The methods that return a value fall back to 0, or to 1 for GetLastValidUserId.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class OrderEntry

    Private Shared Async Function CallCenterOrderUpdated(orderId As Integer) As Task
        Try
            Await mAdo.SqlExecuteAsync("Update Tickets Set OrderUpdated = 1 Where TicketId = " & orderId)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Shared Async Function GetLastValidUserId(posStationId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' When the terminal has no tickets, or its newest ticket has a null UserId,
                ' GetValueOrDefault yields 0. The fallback of 1 applies only when the query
                ' throws.
                Return (Await db.Tickets _
                            .Where(Function(x) x.TerminalId = posStationId) _
                            .OrderByDescending(Function(x) x.TicketId) _
                            .Select(Function(x) x.UserId) _
                            .FirstOrDefaultAsync).GetValueOrDefault
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    Private Shared Async Function GetNewOrderId(userId As Integer, posStationId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' This is the highest TicketId matching both terminal and user. It is 0 when none
                ' match, the same value returned on failure.
                Return Await db.Tickets _
                            .Where(Function(x) x.TerminalId = posStationId And x.UserId = userId) _
                            .OrderByDescending(Function(x) x.TicketId) _
                            .Select(Function(x) x.TicketId) _
                            .FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function MostRecentOrderId() As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' DefaultIfEmpty lets Max return 0 on an empty Tickets table instead of throwing.
                Return Await db.Tickets.Select(Function(x) x.TicketId).DefaultIfEmpty.MaxAsync
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function SaveOrderEntityFramework(order As SubmitOrderDTO) As Task(Of Integer)

        Try

            ' The arguments are positional, so their order must match SaveOrder's parameter list.
            Return Await SaveOrder(
                      order.Order,
                      order.OrderDetails,
                      order.KeepOriginalUserOnRecall,
                      order.RoundFactor,
                      order.AutoSettleFractionalBalance,
                      order.AutoSettleOrdersWithNoTransactions,
                      order.CombineTicketItems,
                      order.IsSplitOrder,
                      order.IsCombineOrder)

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Shared Async Function CheckInOrder(orderId As Integer) As Task(Of Integer)

        Try
            ' orderId is an Integer, so the concatenated SQL contains only its digits.
            Await mAdo.SqlExecuteAsync("Update Tickets Set CheckIn = 1 Where TicketId = " & orderId)

            'remove the bar tab because it is complete
            Await mAdo.SqlExecuteAsync($"Update BarTabs Set Hide = 1 Where TicketId = {orderId.ToString}")

            Return orderId

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
