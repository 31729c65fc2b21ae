' Reads and writes menu-item web images, menu specials and modifier levels through Entity
' Framework. Each shared method opens and disposes its own AppDBContext, so calls share no state
' and need no order. Every method catches any exception, writes it to ErrorLog and returns
' Nothing, which callers receive as Nothing, False or 0 depending on the return type.
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.Entity
Partial Public Class OrderEntry


    Public Shared Async Function GetWebImage(menuItemId As Integer) As Task(Of Byte())
        Try
            Using db = New AppDBContext
                ' Projects only the WebImage column, so an unknown id yields Nothing, the same
                ' result as an item whose image was cleared.
                Return Await db.RegularMenuItems.Where(Function(x) x.RegularItemId = menuItemId).Select(Function(x) x.WebImage).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    Public Shared Async Function ClearWebImage(menuItemId As Integer) As Task(Of Boolean)
        Try
            Using db = New AppDBContext
                Dim photo = Await db.RegularMenuItems.Where(Function(x) x.RegularItemId = menuItemId).FirstOrDefaultAsync()
                ' If no row matches, photo is Nothing and this line throws, so the caller gets
                ' False.
                photo.WebImage = Nothing
                Await db.SaveChangesAsync
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    Public Shared Async Function GetRegularMenuSpecial(specialPriceId As Integer) As Task(Of RegularMenuSpecial)
        Try
            Using db = New AppDBContext
                Return Await db.RegularMenuSpecials.Where(Function(x) x.SpecialPriceId = specialPriceId).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Shared Async Function SaveRegularMenuSpecial(regularMenuSpecial As RegularMenuSpecial) As Task(Of Integer)
        Try
            Using db = New AppDBContext
                ' Id 0 means a new row to insert. Any other id attaches the object and marks all
                ' its properties modified, so every column is overwritten with its values.
                If regularMenuSpecial.SpecialPriceId = 0 Then
                    db.RegularMenuSpecials.Add(regularMenuSpecial)
                Else
                    db.Entry(regularMenuSpecial).State = EntityState.Modified
                End If
                Await db.SaveChangesAsync
                Return regularMenuSpecial.SpecialPriceId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing as an Integer is 0, the same value that marks an unsaved special.
            Return Nothing
        End Try

    End Function


    Public Shared Async Function ModifierLevels() As Task(Of IEnumerable(Of OptionalLevel))
        Try
            Using db = New AppDBContext
                Dim levels = Await db.OptionalLevels.OrderBy(Function(x) x.ButtonCaption).ToListAsync
                Return New List(Of OptionalLevel)(levels)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
