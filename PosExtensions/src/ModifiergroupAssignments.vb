' Lists the other menu items in a category, as ids or as names. Each call opens its own context
' and excludes the given item by id. Errors are logged and yield Nothing.
Imports System.Data.Entity
Imports LormeTia

Public Class ModifierGroupAssignments

    Public Shared Async Function MenuItemsInCategoryById(menuItemId As Integer, menuCategoryId As Integer) As Task(Of IEnumerable(Of Integer))

        Try
            Using ct = New AppDBContext
                Return Await ct.RegularMenuItems.Where(Function(x) x.RegularItemId <> menuItemId AndAlso x.MenuCategoryId = menuCategoryId).Select(Function(x) x.RegularItemId).ToListAsync
            End Using
        Catch ex As Exception

            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing means the query failed. A category with no other items gives an empty list
            ' instead.
            Return Nothing

        End Try


    End Function

    Public Shared Async Function MenuItemsInCategoryByName(menuItemId As Integer, menuCategoryId As Integer) As Task(Of IEnumerable(Of String))

        Try
            Using ct = New AppDBContext
                Return Await ct.RegularMenuItems.Where(Function(x) x.RegularItemId <> menuItemId AndAlso x.MenuCategoryId = menuCategoryId).Select(Function(x) x.ItemName).ToListAsync
            End Using
        Catch ex As Exception

            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try


    End Function

End Class
