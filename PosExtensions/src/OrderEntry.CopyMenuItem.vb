' Creates a RegularMenu row, either with fixed defaults or by cloning an existing item, and can
' copy an item's modifier group assignments and special prices onto another item id.
' CopyRegularMenuItem returns the new RegularItemId, which callers pass as NewItemId to
' CopyModifiers and CopyRegularMenuSpecialPrices together with the source id. All of these methods
' read the same connection string. Failures are logged and reported as 0 or False rather than
' thrown. Inserted rows are not rolled back when a later step fails.
Imports SettingsHelpers
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public Class OrderEntry

    ''' <summary>
    ''' Returns the new RegularItemId, or 0 when no id comes back or any step throws. When
    ''' cloneItemId is nonzero, itemName and selectedMenuCategoryId are not used, so the copy keeps
    ''' the source row's name and category.
    ''' </summary>
    Public Shared Async Function CopyRegularMenuItem(ByVal itemName As String, ByVal cloneItemId As Integer, ByVal selectedMenuCategoryId As Integer) As Task(Of Integer)
        Dim str As String
        Dim dataReader As SqlDataReader
        Dim sqlCommand As SqlCommand
        Dim sqlConnection As SqlConnection = Nothing
        Dim lastItemId As Integer
        Try
            str = ""
            lastItemId = 0
            ' A cloneItemId of 0 means a brand-new item, not a copy of the row with id 0.
            If cloneItemId = 0 Then
                str = "INSERT INTO RegularMenu (MenuCategoryId, ItemName, PrepText, TimeOn, TimeOff,ExcludeFromSpecialPricing,ExcludeFromEventPricing, Availability, ButtonPosition,WebImageId,dnButtonBackground,dnButtonImagePathFill,dnButtonForeground,dnImageType,dnImagePathId,TaxRateId,TimeBased,TimeInterval, Prep11, Prep12) Values "
                ' The defaults for a new item: the name doubles as PrepText, both times are
                ' '00:00', the button position and TaxRateId are 1, and the button uses
                ' DarkSlateBlue with white text.
                str = str + "(@MenuCategoryId, @ItemName, @ItemName, '00:00', '00:00',0,0,0,1,0,'DarkSlateBlue','DarkSlateBlue','White',0,0,1,0,0,0,0)"
                sqlCommand = New SqlCommand()
                sqlCommand.Parameters.Add(New SqlParameter("@MenuCategoryId", selectedMenuCategoryId))
                ' A Nothing itemName becomes DBNull.Value, so the column receives SQL NULL.
                sqlCommand.Parameters.Add(New SqlParameter("@ItemName", SqlDbType.NVarChar) With {.Value = If(CObj(itemName), DBNull.Value)}) 'insert record
            Else
                ' INSERT ... SELECT copies at most one row, the one whose RegularItemId equals
                ' cloneItemId. If no row matches, nothing is inserted, SCOPE_IDENTITY() yields
                ' NULL and the method returns 0.
                str = "INSERT INTO RegularMenu (ItemName, ItemDescription, Visibility, Language2, SKU, PrepText, PrepTextLanguage2, ButtonPosition, MenuCategoryId, Price, BonusPrice, PLU, PriceByWeight, PriceByWeightMultiplier, PriceByWeightSuffix, TaxRateId, ContainerCharge, Deposit, OrderTypeId, WebDescription, AdditionalPrepTime, FoodStampable, VerifyAge, Prep1, Prep2, Prep3, Prep4, Prep5, Prep6, Prep7, Prep8, Prep9, Prep10, Prep11, Prep12, Label1, Label2, Label3, Label4, Label5, Day1, Day2, Day3, Day4, Day5, Day6, Day7, ButtonImageId, RecipeImageId, LoyaltyPointValue, LoyaltyPointRedemption, TimeOn, TimeOff,ExcludeFromSpecialPricing,ExcludeFromEventPricing, Availability,WebImageId,dnButtonBackground,dnButtonImagePathFill,dnButtonForeground,dnImageType,dnImagePathId, WebPrice,TimeBased,TimeInterval, VectorImage, BitmapImage) SELECT ItemName, ItemDescription, Visibility, Language2, SKU, PrepText, PrepTextLanguage2, ButtonPosition, MenuCategoryId, Price, BonusPrice, PLU, PriceByWeight, PriceByWeightMultiplier, PriceByWeightSuffix, TaxRateId, ContainerCharge, Deposit, OrderTypeId, WebDescription, AdditionalPrepTime, FoodStampable, VerifyAge, Prep1, Prep2, Prep3, Prep4, Prep5, Prep6, Prep7, Prep8, Prep9, Prep10, Prep11, Prep12, Label1, Label2, Label3, Label4, Label5, Day1, Day2, Day3, Day4, Day5, Day6, Day7, ButtonImageId, RecipeImageId, LoyaltyPointValue, LoyaltyPointRedemption,TimeOn,TimeOff,ExcludeFromSpecialPricing,ExcludeFromEventPricing, Availability,WebImageId,dnButtonBackground,dnButtonImagePathFill,dnButtonForeground,dnImageType,dnImagePathId,WebPrice,TimeBased,TimeInterval, VectorImage, BitmapImage FROM RegularMenu WHERE RegularItemId = " & cloneItemId
                ' No parameters are added here because the source id is already part of the
                ' command text.
                sqlCommand = New SqlCommand() 'insert record
            End If

            ' The insert and the read of its new id run as one batch on one connection.
            ' If nothing was inserted, lastItemId stays 0.
            str = str & "; SELECT CAST(SCOPE_IDENTITY() AS INT) AS RegularItemId"
            sqlConnection = New SqlConnection(ConnectionString.ConnString(False))
            sqlConnection.Open()
            sqlCommand.CommandText = str
            sqlCommand.Connection = sqlConnection
            dataReader = Await sqlCommand.ExecuteReaderAsync
            While Await dataReader.ReadAsync
                ' The batch yields one row. A NULL id is skipped, which leaves the result at 0.
                If Not IsDBNull(dataReader.Item("RegularItemId")) Then lastItemId = dataReader.Item("RegularItemId")
            End While
            sqlCommand.Dispose()
            dataReader.Close()
            sqlConnection.Close()
            sqlConnection.Dispose()
            Return lastItemId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        Finally
            ' Runs on both the success and the error path. Disposing a SqlConnection that is
            ' already disposed has no further effect.
            If sqlConnection IsNot Nothing Then sqlConnection.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Copies each MenuOptionalAssignments row of ExistingItemId to NewItemId and keeps the group,
    ''' sort order and Mandatory flag. An item with no assignments still returns True. On an
    ''' exception it returns False, and rows inserted before the failure stay in place.
    ''' </summary>
    Public Shared Async Function CopyModifiers(ByVal ExistingItemId As Integer, ByVal NewItemId As Integer) As Task(Of Boolean)
        Try


            Dim str As String = ""
            str = "Select  OptionalGroupId, SortOrder, Mandatory From MenuOptionalAssignments Where RegularItemId = " & ExistingItemId
            Using sqlConnection As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As SqlCommand = New SqlCommand(str, sqlConnection)
                Dim dataReader As SqlDataReader = Await sqlCommand.ExecuteReaderAsync
                ' The open reader keeps this connection busy, so each insert goes through
                ' ExecuteWithParametersAsync on its own connection.
                While Await dataReader.ReadAsync
                    str = "Insert Into MenuOptionalAssignments (RegularItemId, OptionalGroupId, SortOrder, Mandatory) Values (@RegularItemId, @OptionalGroupId, @SortOrder, @Mandatory)"
                    Await ExecuteWithParametersAsync(str,
                        New SqlParameter("@RegularItemId", NewItemId),
                        New SqlParameter("@OptionalGroupId", dataReader.Item("OptionalGroupId")),
                        New SqlParameter("@SortOrder", dataReader.Item("SortOrder")),
                        New SqlParameter("@Mandatory", dataReader.Item("Mandatory")))
                End While
                sqlCommand.Dispose()
                dataReader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies each RegularMenuSpecials row of ExistingItemId to NewItemId. It follows the same
    ''' pattern as CopyModifiers and has the same True/False result and the same partial-copy
    ''' behaviour on failure.
    ''' </summary>
    Public Shared Async Function CopyRegularMenuSpecialPrices(ByVal ExistingItemId As Integer, ByVal NewItemId As Integer) As Task(Of Boolean)
        Try


            Dim str As String = ""
            ' Every column is read, but only the seven written below are copied. The new rows take
            ' NewItemId as their RegularItemId.
            str = "Select * From RegularMenuSpecials Where RegularItemId = " & ExistingItemId
            Using sqlConnection As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
                sqlConnection.Open()
                Dim sqlCommand As SqlCommand = New SqlCommand(str, sqlConnection)
                Dim dataReader As SqlDataReader = Await sqlCommand.ExecuteReaderAsync
                While Await dataReader.ReadAsync
                    str = "Insert Into RegularMenuSpecials (RegularItemId, StartTime, EndTime, DayOfWeek, PriceMethod, Price, ApplyDiscountOptionals, Disable) Values ("
                    str = str & "@RegularItemId, @StartTime, @EndTime, @DayOfWeek, @PriceMethod, @Price, @ApplyDiscountOptionals, @Disable)"
                    Await ExecuteWithParametersAsync(str,
                        New SqlParameter("@RegularItemId", NewItemId),
                        New SqlParameter("@StartTime", dataReader.Item("StartTime")),
                        New SqlParameter("@EndTime", dataReader.Item("EndTime")),
                        New SqlParameter("@DayOfWeek", dataReader.Item("DayOfWeek")),
                        New SqlParameter("@PriceMethod", dataReader.Item("PriceMethod")),
                        New SqlParameter("@Price", CDbl(dataReader.Item("Price"))),
                        New SqlParameter("@ApplyDiscountOptionals", dataReader.Item("ApplyDiscountOptionals")),
                        New SqlParameter("@Disable", dataReader.Item("Disable")))
                End While
                sqlCommand.Dispose()
                dataReader.Close()
                sqlConnection.Close()
                sqlConnection.Dispose()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a fresh connection for each call and runs one parameterised non-query. Exceptions are
    ''' not caught here; they propagate to the caller's Catch. The callers build new SqlParameter
    ''' objects for every row because a parameter can belong to only one command's collection.
    ''' </summary>
    Private Shared Async Function ExecuteWithParametersAsync(ByVal commandText As String, ByVal ParamArray parameters As SqlParameter()) As Task
        Using connection As New SqlConnection(ConnectionString.ConnString(False))
            Await connection.OpenAsync()
            Using command As New SqlCommand(commandText, connection)
                command.Parameters.AddRange(parameters)
                Await command.ExecuteNonQueryAsync()
            End Using
        End Using
    End Function
End Class
