' Deletes a stored order note, found by the Id of the passed note in a fresh database context, and
' saves the change.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function DeleteOrderNote(orderNote As OrderNote) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim currentNote = db.OrderNotes.FirstOrDefault(Function(x) x.Id = orderNote.Id)
                db.OrderNotes.Remove(currentNote)

                Await db.SaveChangesAsync()

            End Using
            Return True
        Catch ex As Exception
            ' Any failure is logged and reported as False.
            ErrorLog.WriteErrorLog(ex, "DeleteOrderNote")
            Return False
        End Try
    End Function

End Class
