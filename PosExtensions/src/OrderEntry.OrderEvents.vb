' Reads every order event definition and inserts single order events. Each call uses its own
' context and logs any exception under its method name.
Imports System.Data.Entity
Imports SettingsHelpers.ErrorLog

Partial Public Class OrderEntry
    Public Shared Async Function GetOrderEventDefinitions() As Threading.Tasks.Task(Of IEnumerable(Of LormeTia.OrderEventDefinition))
        Try
            Using db As New LormeTia.AppDBContext()
                ' On failure this returns Nothing rather than an empty list, so callers must check
                ' for it.
                Return Await db.OrderEventDefinitions.ToListAsync()
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetOrderEventDefinitions")
            Return Nothing
        End Try
    End Function

    Public Shared Async Function SaveOrderEvent(orderEvent As LormeTia.OrderEvent) As Threading.Tasks.Task(Of Int32)
        Try
            Using db As New LormeTia.AppDBContext()
                db.OrderEvents.Add(orderEvent)
                Await db.SaveChangesAsync()
                ' The Id is read after SaveChangesAsync, which fills in the store-generated key.
                Return orderEvent.Id
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveOrderEvent")
            ' Return Nothing in an Int32 function gives 0, so callers see 0 on failure.
            Return Nothing
        End Try
    End Function
End Class
