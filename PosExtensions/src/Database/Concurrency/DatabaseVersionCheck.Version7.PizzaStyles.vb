' Adds pizza styles and pizza ingredients to the option tables, and replaces null business-day
' notes with empty strings. For each of styles and ingredients, the code inserts a new
' OptionalGroups row and reads its id back as the highest OptionalGroupId. It then copies every
' row of the matching source table into Optionals under that id. Both methods log any exception
' through WriteErrorLog and return normally, so the caller goes on to its next steps.
Imports System.Data.SqlClient
Imports PosExtensions.Extensions.DataReaderExtensions
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Styles and ingredients follow the same insert, read-back and copy sequence. The ingredients
    ''' half must come second because each read-back takes whichever group id is newest at that
    ''' moment.
    ''' </summary>
    Private Async Function AddWebPizzaStylesIngredients() As Task
        Try

            Dim sql As String
            Dim sqlConnection As SqlConnection
            Dim sqlCommand As SqlCommand
            Dim sqlReader As SqlDataReader
            Dim optionalGroupId As Integer

            sql = "INSERT INTO OptionalGroups (OptionalGroupDescription,Language2,BackgroundColor,Disable,Exclusive,OptionalLevel1,OptionalLevel2,OptionalLevel3,OptionalLevel4,OptionalLevel5,Markup,OptionalType,IngredientsIncluded,IngredientsPrefix) " &
                "VALUES('Pizza Styles','Pizza Styles',0,0,0,0,0,0,0,0,0,4,2,'*')"

            Await mAdo.SqlExecuteAsync(sql)

            ' The group just inserted is taken to be the one with the highest OptionalGroupId. Top
            ' 1 returns at most one row, so the loop assigns the id at most once.
            sql = "Select Top 1 OptionalGroupId From OptionalGroups Order By OptionalGroupId Desc"

            sqlConnection = New SqlConnection(ConnString(False))
            sqlCommand = Nothing
            sqlReader = Nothing
            Try
                sqlConnection.Open()
                sqlCommand = New SqlCommand(sql, sqlConnection)
                sqlReader = Await sqlCommand.ExecuteReaderAsync

                While Await sqlReader.ReadAsync()
                    optionalGroupId = CInt(sqlReader("OptionalGroupId"))
                End While
            Finally
                ' This cleanup runs even when the query throws, so the connection is released
                ' before the outer Catch logs the error.
                If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
                If sqlReader IsNot Nothing Then sqlReader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

            ' If the query returns no row, optionalGroupId stays 0 and the copy is skipped.
            If optionalGroupId > 0 Then
                ' Example: if the new group id is 12, each PizzaStyles row becomes one Optionals
                ' row with OptionalGroupId 12. Its PizzaStyleName fills the four name and
                ' prep-text columns, its ButtonPosition is kept, and every other column takes the
                ' literal value shown.
                sql = "Insert Into Optionals ([OptionalGroupId],[OptionalName],[Language2],[PrepText],[PrepTextLanguage2],[Visibility],[OptionalType],[ButtonPosition],[StoreOnly],[WebOnly],[Price],[PriceLevel1],[PriceLevel2],[PriceLevel3],[PriceLevel4],[PriceLevel5],[ButtonColor],[FontColor],[ShowCaption],[TextAlign],[TextPosition],[ImageAlign],[FontSize],[FontBold],[FontItalic],[ButtonImageId],[RecipeImageId]) " &
                      "Select " & CStr(optionalGroupId) & ",[PizzaStyleName],[PizzaStyleName],[PizzaStyleName],[PizzaStyleName],2,0,[ButtonPosition],0,0,0,0,0,0,0,0,8677139,16777215,1,0,0,0,0,1,0,0,0 From PizzaStyles"

                Await mAdo.SqlExecuteAsync(sql)

            End If

            sql = "INSERT INTO OptionalGroups (OptionalGroupDescription,Language2,BackgroundColor,Disable,Exclusive,OptionalLevel1,OptionalLevel2,OptionalLevel3,OptionalLevel4,OptionalLevel5,Markup,OptionalType,IngredientsIncluded,IngredientsPrefix) " &
                  "VALUES('Pizza Ingredients','Pizza Ingredients',0,0,0,0,0,0,0,0,0,4,2,'*')"

            Await mAdo.SqlExecuteAsync(sql)


            sql = "Select Top 1 OptionalGroupId From OptionalGroups Order By OptionalGroupId Desc"

            sqlConnection = New SqlConnection(ConnString(False))
            sqlCommand = Nothing
            sqlReader = Nothing
            Try
                sqlConnection.Open()
                sqlCommand = New SqlCommand(sql, sqlConnection)
                sqlReader = Await sqlCommand.ExecuteReaderAsync

                While Await sqlReader.ReadAsync()
                    optionalGroupId = CInt(sqlReader("OptionalGroupId"))
                End While
            Finally
                If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
                If sqlReader IsNot Nothing Then sqlReader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Try

            ' The same guard applies to the ingredients group. If the query returns no row,
            ' optionalGroupId still holds the value set earlier.
            If optionalGroupId > 0 Then

                sql = "Insert Into Optionals ([OptionalGroupId],[OptionalName],[Language2],[PrepText],[PrepTextLanguage2],[Visibility],[OptionalType],[ButtonPosition],[StoreOnly],[WebOnly],[Price],[PriceLevel1],[PriceLevel2],[PriceLevel3],[PriceLevel4],[PriceLevel5],[ButtonColor],[FontColor],[ShowCaption],[TextAlign],[TextPosition],[ImageAlign],[FontSize],[FontBold],[FontItalic],[ButtonImageId],[RecipeImageId]) " &
                      "Select " & CStr(optionalGroupId) & ",[PizzaIngredientName],[PizzaIngredientName],[PizzaIngredientName],[PizzaIngredientName], 2 , 0,[ButtonPosition],0,0,0,0,0,0,0,0,8677139,16777215,1,0,0,0,0,1,0,0,0 From PizzaIngredients"

                Await mAdo.SqlExecuteAsync(sql)

            End If

        Catch ex As Exception

            ' A failure at any step stops the remaining steps, and rows inserted by earlier
            ' statements are not removed here.
            WriteErrorLog(ex, "AddWebPizzaStylesIngredients")

        End Try
    End Function

    Private Async Function BusinessDayLogHistoricalNotesNullFix() As Task
        Try

            Dim sql As String

            ' Only rows whose HistoricalNotes is null change, so running this again alters
            ' nothing.
            sql = "Update BusinessDayLog Set HistoricalNotes = '' Where HistoricalNotes Is Null"
            Await mAdo.SqlExecuteAsync(sql)

        Catch ex As Exception

            WriteErrorLog(ex, "BusinessDayLogHistoricalNotesNullFix")

        End Try
    End Function

End Class
End Namespace
