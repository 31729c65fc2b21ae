Imports System.Threading.Tasks
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers

Partial Public Class OrderEntry

#Region "Menu Category Entity"

    ''' <summary>
    ''' Get Menu Categories
    ''' </summary>
    ''' <param name="includeAll">
    ''' includeAll = True: Includes delivery and development category record.
    ''' This is False for user ability to set ButtonPosition
    ''' This is True for syncing to terminals
    ''' </param>
    ''' <param name="isApp">
    ''' isApp = False: This keeps the images so the terminal has them locally
    ''' isApp = True: This removes the image information from the object to speed up the sync
    ''' (the app shows no category images), as RegularMenu does for its items
    ''' </param>
    ''' <returns></returns>
    Public Shared Async Function MenuCategories(Optional includeAll As Boolean = False, Optional isApp As Boolean = False) _
        As Task(Of IEnumerable(Of MenuCategory))

        Try
            Await PosExtensions.Utilities.ImageResize.ResizeMenuCategories(200)

            Using context As New AppDBContext

                Dim x As List(Of MenuCategory)

                If includeAll = True Then

                    x = Await context.MenuCategories.OrderBy(Function(y) y.MenuCategoryName).ToListAsync
                Else

                    x = Await context.MenuCategories.Where(Function(y) y.Visibility <> 0 Or
                        y.IsRetail <> 0).OrderBy(Function(z) z.ButtonPosition).ToListAsync

                End If

                If isApp = True Then
                    '---This for the Order Entry---
                    '----------------------------------------------
                    For Each menuCategory In x
                        menuCategory.BitmapImage = Nothing
                        menuCategory.VectorImage = String.Empty
                        menuCategory.dnImageType = 0
                    Next

                End If

                Return x

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally

        End Try

    End Function

#End Region


End Class
