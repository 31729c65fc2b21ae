' Stores an even split count and the splitting user on a ticket, then works out the ticket's full
' total and passes it with the subtotal to SplitEvenRoundingErrorFix; any exception is logged and
' returns False.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Partial Public Class OrderEntry

    Public Shared Async Function SplitEven(orderId As Integer, splitEvenOrderCount As Integer, vatTax As Boolean, userId As Integer) As Task(Of Boolean)
        Try
            Using context As New AppDBContext
                Dim Order = Await context.Tickets.Where(Function(x) x.TicketId = orderId).FirstOrDefaultAsync

                Order.Split = splitEvenOrderCount
                Order.SplitUserId = userId
                ' This save comes before the rounding step, so the split count stays stored even
                ' if that step fails.
                Await context.SaveChangesAsync

                'GET TAX PERCENTAGE
                Dim totalTaxPercentage As Double = If(vatTax = True, 0, Order.Tax1.GetValueOrDefault + Order.Tax2.GetValueOrDefault + Order.Tax3.GetValueOrDefault)

                Dim salesSubTotal As Double = Order.Subtotal.GetValueOrDefault
                Dim salesTotal As Double = salesSubTotal - Order.Discount.GetValueOrDefault
                Dim SalesGratuity As Double = Order.GratuityAmount.GetValueOrDefault
                Dim deliveryCharges As Double = Order.DeliveryCharge.GetValueOrDefault
                Dim surchargeAMount As Double = Order.SurchargeAmount.GetValueOrDefault

                ' The total is the discounted subtotal plus tax, gratuity, delivery and surcharge,
                ' e.g. 100 - 10 + 8 + 5 + 2 + 0 = 105; a null Subtotal throws here and returns
                ' False.
                Await SplitEvenRoundingErrorFix(orderId, Order.Subtotal.Value, salesTotal + totalTaxPercentage + SalesGratuity + deliveryCharges + surchargeAMount, splitEvenOrderCount)

                Return True

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function


End Class
