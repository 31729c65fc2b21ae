' Reads, saves, clears and decrements MenuItemCounter rows, each call opening and disposing its
' own AppDBContext, so no context or tracked entity is shared between calls. Exceptions are
' written to ErrorLog and turned into a fallback return value (Nothing, 0 or False), so callers
' must check the result rather than catch.
Imports System.Data.Entity
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Public Class MenuItemCounterHelpers
    Public Shared Async Function GetMenuItemQuantityLog() As Task(Of IEnumerable(Of MenuItemCounter))
        Try
            Using db = New AppDBContext
                Return Await db.MenuItemCounters.ToListAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdateMenuItemCounter(menuItemCounter As MenuItemCounter) As Task(Of Integer)
        Try
            Using db = New AppDBContext
                ' The Delete flag wins over Id; Id 0 marks a new row, and any other Id is attached
                ' as modified, so all its columns are written.
                If menuItemCounter.Delete Then
                    db.Entry(Of MenuItemCounter)(menuItemCounter).State = EntityState.Deleted
                ElseIf menuItemCounter.Id = 0 Then
                    db.Entry(Of MenuItemCounter)(menuItemCounter).State = EntityState.Added
                Else
                    db.Entry(Of MenuItemCounter)(menuItemCounter).State = EntityState.Modified
                End If
                Await db.SaveChangesAsync()
                Return menuItemCounter.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for an Integer, so a failure looks like an unsaved new row's
            ' Id.
            Return Nothing
        End Try
    End Function

    Public Shared Async Function ClearMenuItemCounters() As Task(Of Boolean)
        Try
            Using posDB = New AppDBContext
                ' Runs as raw SQL, removing every row without loading any entity.
                Await posDB.Database.ExecuteSqlCommandAsync("TRUNCATE TABLE [MenuItemCounters]")
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function GetMenuItemCounterCurrentQuantity(itemId As Integer) As Task(Of Integer)
        Try
            Using posDB = New AppDBContext
                ' DefaultIfEmpty(-1) makes an item with no counter row return -1, while an error
                ' returns 0 below.
                Return Await posDB.MenuItemCounters.Where(Function(x) x.ItemId = itemId).Select(Function(x) x.CurrentQuantity).DefaultIfEmpty(-1).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdateMenuItemCounterCurrentQuantity(itemId As Integer, quantityToDeduct As Integer) As Task(Of Integer)
        Try
            Using posDB = New AppDBContext
                Dim menuItemCounter = Await posDB.MenuItemCounters.Where(Function(x) x.ItemId = itemId).FirstOrDefaultAsync()
                If menuItemCounter IsNot Nothing Then
                    ' No lower bound is applied: deducting 5 from a quantity of 3 stores -2.
                    menuItemCounter.CurrentQuantity -= quantityToDeduct
                    Await posDB.SaveChangesAsync()
                    Return menuItemCounter.ItemId
                Else
                    Return 0
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
