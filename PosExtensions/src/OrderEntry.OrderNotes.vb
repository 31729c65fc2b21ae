' Lists the notes attached to one ticket and adds new notes. Each call uses its own context and
' logs failures under its method name.
Imports System.Data.Entity
Imports System.Runtime.CompilerServices
Imports SettingsHelpers.ErrorLog

Partial Public Class OrderEntry
    Public Shared Async Function OrderNotes(ByVal orderId As Integer) As Threading.Tasks.Task(Of IEnumerable(Of LormeTia.OrderNote))
        Try
            Using db As New LormeTia.AppDBContext()
                ' Notes are sorted alphabetically by their text, not by the order they were added.
                Return Await db.OrderNotes.Where(Function(x) x.TicketId = orderId).OrderBy(Function(x) x.Note).ToListAsync()
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "OrderNotes")
            ' An empty list on failure means callers cannot tell an error from a ticket with no
            ' notes.
            Return New List(Of LormeTia.OrderNote)
        End Try
    End Function

    Public Shared Async Function SaveOrderNote(ByVal orderNote As LormeTia.OrderNote) As Threading.Tasks.Task(Of Boolean)
        Try
            Using db As New LormeTia.AppDBContext()
                db.OrderNotes.Add(orderNote)
                Await db.SaveChangesAsync()
            End Using
            ' True is returned only after the insert is saved. Any exception is logged and gives
            ' False.
            Return True
        Catch ex As Exception
            WriteErrorLog(ex, "SaveOrderNote")
            Return False
        End Try
    End Function
End Class
