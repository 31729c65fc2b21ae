' Two corrections for an evenly split ticket. One clears a ticket's Split value. The other lowers
' the stored Subtotal by the gap between the total due and the sum of equal, currency-rounded
' shares. Each opens its own short-lived context and returns True, or logs the exception and
' returns False.
Imports System.Data.Entity
Imports System.Drawing.Printing
Imports SettingsHelpers.ErrorLog

Partial Public Class OrderEntry
    Public Shared Async Function UndoSplitEven(ByVal orderId As Int32) As Threading.Tasks.Task(Of Boolean)
        Try
            Using db As New LormeTia.AppDBContext()
                ' FirstOrDefaultAsync yields Nothing for an unknown id, so the next line throws;
                ' the catch then logs it and returns False.
                Dim ticket As LormeTia.Ticket = Await db.Tickets.Where(Function(x) x.TicketId = orderId).FirstOrDefaultAsync()
                ticket.Split = 0
                Await db.SaveChangesAsync()
            End Using
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, "UndoSplitEven")
            Return False
        End Try
    End Function

    Public Shared Async Function SplitEvenRoundingErrorFix(ByVal orderId As Int32, ByVal Subtotal As Double, ByVal TotalDue As Double, ByVal SplitEvenOrderCount As Double) As System.Threading.Tasks.Task(Of Boolean)
        Try
            ' Formatting with "C" and converting the string back to Double rounds the value to the
            ' current culture's currency precision.
            Dim TotalDueWithoutTip As Double = TotalDue.ToString("C")
            Dim SplitOriginal As Double = (TotalDue / SplitEvenOrderCount).ToString("C")

            ' Example: TotalDue 10 split over 3 gives shares of 3.33 that sum to 9.99. SplitDiff
            ' is then 0.01, and Subtotal is written 0.01 lower.
            Dim SplitDiscountTotal As Double = (TotalDue / SplitEvenOrderCount).ToString("C") * SplitEvenOrderCount
            Dim SplitDiff As Double = TotalDueWithoutTip - SplitDiscountTotal
            Dim sql As String = "Update Tickets Set [Subtotal] = @p0 Where TicketId = @p1"

            Using db As New LormeTia.AppDBContext()
                ' Positional arguments bind to @p0 and @p1 in order. The affected-row count is
                ' ignored, so True is returned even if no ticket matched.
                Await db.Database.ExecuteSqlCommandAsync(sql, Subtotal - SplitDiff, orderId)
                Return True
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SplitEvenRoundingErrorFix")
            Return False
        End Try
    End Function

End Class
