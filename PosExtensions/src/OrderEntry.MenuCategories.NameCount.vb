' Looks up a menu category's name and counts the items in a category. The name comes from a
' parameterized SQL query read through ADO.NET. The count comes from the entity context, with the
' menu type choosing the item table. Both functions log any exception and then return a fallback
' value.
Imports System.Data.Entity

Partial Public Class OrderEntry

    Public Shared Async Function MenuCategoryNameFromId(ByVal menuCategoryId As Integer) As Task(Of String)
        Try
            Dim categoryName As String = String.Empty
            Dim labelText As String = String.Empty
            Dim sql As String = "Select MenuCategoryName From MenuCategories Where MenuCategoryId = @MenuCategoryId"
            Using connection As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlClient.SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@MenuCategoryId", menuCategoryId)
                    Using reader As SqlClient.SqlDataReader = Await command.ExecuteReaderAsync()
                        ' When several rows match, the last row's name wins. When no row matches,
                        ' the result stays an empty string.
                        While Await reader.ReadAsync()
                            labelText = Common.DbHelpers.StringOrDefault(reader("MenuCategoryName"), "Empty")
                        End While
                        command.Dispose()
                        reader.Close()
                        connection.Close()
                        connection.Dispose()
                        Return labelText
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "MenuCategoryNameFromId")
            ' Nothing signals a failure, which a caller can tell apart from the empty string
            ' returned when no row was found.
            Return Nothing
        End Try
    End Function


    Public Shared Async Function MenuCategoryItemCount(menuCategory As LormeTia.MenuCategory) As Task(Of Integer)
        Try
            ' Menu type 2 counts BarMenuItems, and every other type counts RegularMenuItems.
            If menuCategory.MenuTypeId = 2 Then
                Using dbcontext As New LormeTia.AppDBContext
                    Return Await dbcontext.BarMenuItems.Where(Function(x) x.MenuCategoryId = menuCategory.MenuCategoryId).CountAsync
                End Using
            Else
                Using dbcontext As New LormeTia.AppDBContext
                    Return Await dbcontext.RegularMenuItems.Where(Function(x) x.MenuCategoryId = menuCategory.MenuCategoryId).CountAsync
                End Using
            End If
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "MenuCategoryItemCount")
            ' A failure returns 0, which looks the same as an empty category.
            Return 0
        End Try
    End Function

End Class
