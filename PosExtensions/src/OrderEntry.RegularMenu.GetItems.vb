' Reads menu records from the database for order entry: three lookups each fetch one regular item,
' bar item or modifier by id, and RegularMenu lists the visible, categorized regular items. Each
' method opens its own AppDBContext, which is disposed when it returns, so calls share no state.
' Any exception is logged through WriteErrorLog and turned into Nothing, so callers must check for
' Nothing instead of catching errors.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

''' <summary>
''' Regular and Bar Menu Items
''' </summary>
Partial Public Class OrderEntry

#Region "get Regular and Bar Menu Item"


    ''' <summary>
    ''' Returns Nothing both when no row has this id and when the query fails; GetBarMenuItem and
    ''' GetModifierItem behave the same way.
    ''' </summary>
    Public Shared Async Function GetRegularMenuItem(id As Integer) As Task(Of RegularMenu)
        Try
            Using Db = New AppDBContext
                Return Await Db.RegularMenuItems.Where(Function(x) x.RegularItemId = id).FirstOrDefaultAsync()
            End Using

        Catch ex As Exception
            ex.WriteErrorLog()
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetBarMenuItem(id As Integer) As Task(Of BarMenu)
        Try
            Using Db = New AppDBContext
                Return Await Db.BarMenuItems.Where(Function(x) x.BarItemId = id).FirstOrDefaultAsync()
            End Using

        Catch ex As Exception
            ex.WriteErrorLog()
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetModifierItem(id As Integer) As Task(Of _Optional)
        Try
            Using Db = New AppDBContext
                Return Await Db.Optionals.Where(Function(x) x.OptionalId = id).FirstOrDefaultAsync()
            End Using

        Catch ex As Exception
            ex.WriteErrorLog()
            Return Nothing
        End Try
    End Function

#End Region

#Region "async function RegularMenu()"


    ''' <summary>
    ''' Gets Regular Menu Items
    ''' </summary>
    Public Shared Async Function RegularMenu(forceAlphabeticalSort As Boolean, Optional isApp As Boolean = False) As Task(Of IEnumerable(Of RegularMenu))

        Try
            Using Db = New AppDBContext

                Dim items As IEnumerable(Of RegularMenu)

                ' Or does not short-circuit, so the setting is read even when
                ' forceAlphabeticalSort is True. A missing setting counts as False, which means
                ' items are sorted by button position.
                If forceAlphabeticalSort Or Await Utilities.MiscUtilities.GetBool("OrderMenuItemsAlphabetically", False) Then

                    ' Rows whose Visibility is 0 or that have no MenuCategoryId are left out of
                    ' both orderings.
                    items = (Await Db.RegularMenuItems.Where(Function(x) x.Visibility.Value <> 0 AndAlso x.MenuCategoryId IsNot Nothing).OrderBy(Function(x) x.ItemName).ToListAsync)

                Else

                    items = (Await Db.RegularMenuItems.Where(Function(x) x.Visibility.Value <> 0 AndAlso x.MenuCategoryId IsNot Nothing).OrderBy(Function(x) x.ButtonPosition).ToListAsync)
                End If

                ' These changes only alter the returned objects. This method never calls
                ' SaveChanges, so the cleared fields are not written back to the database.
                For Each item In items
                    item.WebImage = Nothing
                Next

                ' App callers also get BitmapImage, VectorImage and WebDescription cleared and
                ' dnImageType set to 0.
                If isApp Then
                    For Each item In items
                        item.BitmapImage = Nothing
                        item.VectorImage = String.Empty
                        item.WebDescription = String.Empty
                        item.dnImageType = 0
                    Next
                End If

                Return items
            End Using

        Catch ex As Exception
            ex.WriteErrorLog()
            Return Nothing
        End Try

    End Function


#End Region

End Class
