' Copies web-facing fields onto one existing menu item: either the price and description from a
' passed item, or an image. Each method loads the tracked row by id in its own context, assigns
' only those fields, saves, and returns the id. Any exception is logged and the result becomes 0,
' since Nothing converts to 0 for Integer.
Imports System.Data.Entity
Imports LormeTia

Public Class OnlineOrderingMenuItemEditor

    Public Shared Async Function SaveOnlineOrderingMenuItem(ByVal regularMenuItem As RegularMenu) As Task(Of Integer)

        Try
            Using ctx = New AppDBContext

                ' An id with no matching row leaves menUpdater as Nothing, so the next assignment
                ' throws and the method returns 0.
                Dim menUpdater As RegularMenu = Await ctx.RegularMenuItems.FirstOrDefaultAsync(Function(x) x.RegularItemId = regularMenuItem.RegularItemId)

                menUpdater.WebPrice = regularMenuItem.WebPrice
                menUpdater.WebDescription = regularMenuItem.WebDescription

                Await ctx.SaveChangesAsync
                Return regularMenuItem.RegularItemId

            End Using
        Catch ex As Exception

            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try


    End Function

    Public Shared Async Function SaveOnlineOrderingWebImage(menuItemId As Integer, bitmapImage As Object) As Task(Of Integer)

        Try
            Using ctx = New AppDBContext
                Dim regularMenuUpdator As RegularMenu = Await ctx.RegularMenuItems.FirstOrDefaultAsync(Function(x) x.RegularItemId = menuItemId)
                regularMenuUpdator.WebImage = bitmapImage
                Await ctx.SaveChangesAsync
                Return regularMenuUpdator.RegularItemId
            End Using
        Catch ex As Exception

            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try


    End Function


End Class
