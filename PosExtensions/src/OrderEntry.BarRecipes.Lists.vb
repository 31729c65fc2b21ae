' Loads the bar recipe categories and the bar recipes from the database as lists. Each function
' opens its own connection from the configured connection string and reads every row through the
' DbHelpers converters. An empty table gives an empty list, while any exception is logged and
' gives Nothing, so callers must test for Nothing. Each recipe also gets a glass value looked up
' from its ImageId.
Imports LormeTia
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    Public Shared Async Function GetBarRecipeCategories() As Task(Of IEnumerable(Of BarRecipeCategory))
        Try
            Dim reader As SqlDataReader
            Dim sql As String = String.Empty
            Dim list As New List(Of BarRecipeCategory)

            ' Rows come back sorted by category name, ascending.
            sql = "Select * From BarRecipeCategories Order By BarRecipeCategory Asc"
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            reader = Await cmd.ExecuteReaderAsync
            While Await reader.ReadAsync 'go through the rows
                Dim x As New BarRecipeCategory
                ' The second argument to each DbHelpers call is the fallback value for that
                ' column.
                x.BarRecipeCategoryId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("BarRecipeCategoryId"), 0)
                ' The marker text is the fallback for the name, so a bad value shows up visibly in
                ' the list instead of as a blank.
                x.BarRecipeCategory1 = PosExtensions.Common.DbHelpers.StringOrDefault(reader("BarRecipeCategory"), "CATEGORY NAME ERROR")
                list.Add(x)
            End While
            cmd.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return list
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetBarRecipes() As Task(Of IEnumerable(Of BarRecipe))
        Try
            Dim reader As SqlDataReader
            Dim sql As String = String.Empty
            Dim list As New List(Of BarRecipe)

            sql = "Select * From BarRecipes Order By BarRecipeName"
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            reader = Await cmd.ExecuteReaderAsync
            While Await reader.ReadAsync 'go through the rows
                Dim x As New BarRecipe
                x.BarRecipeId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("BarRecipeId"), 0)
                x.BarRecipeCategoryId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("BarRecipeCategoryId"), 0)
                ' Unlike the category name, the text columns here pass 0 as the fallback.
                x.BarRecipeName = PosExtensions.Common.DbHelpers.StringOrDefault(reader("BarRecipeName"), 0)
                x.BarRecipeIngredients = PosExtensions.Common.DbHelpers.StringOrDefault(reader("BarRecipeIngredients"), 0)
                x.BarRecipeDesc = PosExtensions.Common.DbHelpers.StringOrDefault(reader("BarRecipeDesc"), 0)
                x.ImageId = PosExtensions.Common.DbHelpers.IntOrDefault(reader("ImageId"), 0)
                ' This must follow the ImageId assignment above, because it reads x.ImageId; a row
                ' with no readable ImageId is looked up with 0.
                x.DrinkGlass = DrinkGlassInfoFromID(x.ImageId)

                list.Add(x)
            End While
            cmd.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return list
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
