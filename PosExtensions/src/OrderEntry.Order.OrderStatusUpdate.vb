' Adds an order status update through the Entity Framework context and returns its Id as read
' after SaveChangesAsync; on any exception it logs the error and returns 0.
Imports SettingsHelpers
Imports System.Data.Entity
Imports LormeTia

Partial Public Class OrderEntry

    Public Shared Async Function AddOrderStatusUpdate(orderStatusUpdate As OrderStatusUpdate) As Task(Of Integer)
        Try

            Using context As New AppDBContext

                context.OrderStatusUpdates.Add(orderStatusUpdate)

                Await context.SaveChangesAsync()

                Return orderStatusUpdate.Id

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
