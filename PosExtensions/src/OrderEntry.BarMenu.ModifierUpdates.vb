' Reads the regular menu sorted by item name and saves bar modifiers and bar preps through Entity
' Framework, each call in its own short-lived context. A save inserts when the key is zero and
' otherwise updates, then returns the key. Failures are logged and return Nothing or 0.
Imports System.Data.Entity
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class OrderEntry
    Public Shared Async Function RegularMenuAll() As Task(Of IEnumerable(Of RegularMenu))
        Try
            Using db As New AppDBContext
                Dim itemList = (From x In db.RegularMenuItems Order By x.ItemName).ToListAsync
                ' The query task is started above and awaited here, inside the Using block, so the
                ' context is still open when the rows are read.
                Return New List(Of RegularMenu)(Await itemList)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RegularMenuAll")
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdateBarModifier(barModifier As BarOptional) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                If barModifier.BarOptionalId = 0 Then
                    db.BarModifiers.Add(barModifier)
                Else
                    ' Marking the detached object Modified attaches it and writes every property,
                    ' not only the changed ones.
                    db.Entry(barModifier).State = Entity.EntityState.Modified
                End If

                Await db.SaveChangesAsync

                ' After saving, an added entity with a database-generated key has that key filled
                ' in, so a new modifier returns its new id.
                Return barModifier.BarOptionalId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateBarModifier")
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdateBarPrep(barPrep As BarPrep) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                If barPrep.BarPrepId = 0 Then
                    db.BarPrepItems.Add(barPrep)
                Else
                    db.Entry(barPrep).State = Entity.EntityState.Modified
                End If

                Await db.SaveChangesAsync

                Return barPrep.BarPrepId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateBarPrep")
            Return 0
        End Try
    End Function


End Class
