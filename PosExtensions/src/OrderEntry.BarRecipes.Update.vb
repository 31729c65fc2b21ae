' Saves a bar recipe with parameterized SQL and returns its id. A zero BarRecipeId selects an
' insert that also selects SCOPE_IDENTITY in the same batch. Any other id selects an update keyed
' on that id. Null text fields are sent as empty strings. A null recipe or any exception yields 0,
' and the exception is written to the error log.
Imports System.Data.SqlClient
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Class OrderEntry
    Public Shared Async Function BarRecipeUpdate(recipe As BarRecipe) As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim id As Integer = 0
            If recipe Is Nothing Then Return 0
            With recipe
                If recipe.BarRecipeId = 0 Then
                    'New
                    sql = "Insert Into BarRecipes (BarRecipeName, BarRecipeIngredients, BarRecipeDesc, ImageId, BarRecipeCategoryId) "
                    sql = sql & "Values(@BarRecipeName, @BarRecipeIngredients, @BarRecipeDesc, @ImageId, @BarRecipeCategoryId); "
                    ' SCOPE_IDENTITY gives the identity created in this batch's scope, so
                    ' ExecuteScalarAsync below reads the new row's id as the first column of the
                    ' single result.
                    sql = sql & "Select Cast(SCOPE_IDENTITY() As Int)"
                Else
                    'Update
                    sql = "Update BarRecipes Set BarRecipeName = @BarRecipeName, BarRecipeIngredients = @BarRecipeIngredients, "
                    sql = sql & "BarRecipeDesc = @BarRecipeDesc, ImageId = @ImageId, BarRecipeCategoryId = @BarRecipeCategoryId Where BarRecipeId = @BarRecipeId"
                End If
            End With

            Using saveCn As New SqlConnection(ConnectionString.ConnString(False))
                saveCn.Open()
                Using saveCmd As New SqlCommand(sql, saveCn)
                    saveCmd.Parameters.AddWithValue("@BarRecipeName", If(recipe.BarRecipeName, String.Empty))
                    saveCmd.Parameters.AddWithValue("@BarRecipeIngredients", If(recipe.BarRecipeIngredients, String.Empty))
                    saveCmd.Parameters.AddWithValue("@BarRecipeDesc", If(recipe.BarRecipeDesc, String.Empty))
                    ' DrinkGlass must be set; if it is null this line throws and the catch returns
                    ' 0.
                    saveCmd.Parameters.AddWithValue("@ImageId", recipe.DrinkGlass.ID)
                    saveCmd.Parameters.AddWithValue("@BarRecipeCategoryId", recipe.BarRecipeCategoryId)
                    ' Only the update text references @BarRecipeId, so the parameter is added only
                    ' when the id is non-zero.
                    If recipe.BarRecipeId <> 0 Then
                        saveCmd.Parameters.AddWithValue("@BarRecipeId", recipe.BarRecipeId)
                    End If
                    ' An insert reads the id back as a scalar. An update returns no rows, and its
                    ' affected-row count is not used.
                    If recipe.BarRecipeId = 0 Then
                        id = Convert.ToInt32(Await saveCmd.ExecuteScalarAsync())
                    Else
                        Await saveCmd.ExecuteNonQueryAsync()
                    End If
                End Using
            End Using

            ' For an insert, the new id is returned by the insert itself. Only if none came back
            ' is the largest BarRecipeId read on a second connection after the save has finished.
            If recipe.BarRecipeId = 0 AndAlso id = 0 Then
                sql = "Select Top 1 BarRecipeId From BarRecipes Order By BarRecipeId Desc"
                Dim dr As SqlDataReader
                Dim cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sql, cn)
                dr = Await cmd.ExecuteReaderAsync
                Do While Await dr.ReadAsync
                    ' The query returns at most one row, so id ends as the largest BarRecipeId, or
                    ' stays 0 when the table is empty.
                    id = dr.Item("BarRecipeId")
                Loop
                cmd.Dispose()
                dr.Close()
                cn.Close()
                cn.Dispose()
            ElseIf recipe.BarRecipeId <> 0 Then
                ' An update returns the id the caller passed in, whether or not a row matched it.
                id = recipe.BarRecipeId
            End If

            Return id
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarRecipeUpdate")
            Return 0
        End Try
    End Function


End Class
