' Loads modifier rows and regular-menu special rows from SQL Server into lists of _Optional and
' RegularMenuSpecial, and inserts or updates a MenuCategory through an Entity Framework context.
' The two readers each build a SELECT string, open their own connection from
' ConnectionString.ConnString(False), and map every row through the Common.DbHelpers defaulting
' helpers. They fill StoreId from the row only when StartupParameters.IsCallCenter() is true. The
' methods share no state, and each one logs any exception under its own name and returns Nothing,
' which for UpdateMenuCategory's Integer result is 0.
Imports LormeTia
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports SettingsHelpers.ErrorLog

Partial Public Class OrderEntry

    ''' <summary>
    ''' get a list of all modifiers regardless of Optional Type
    ''' </summary>
    ''' <param name="isBackOffice"></param>
    ''' <param name="optionalGroupId"></param>
    ''' <returns></returns>
    Public Shared Async Function RegularMenuModifiers(Optional ByVal skipBuiltInImages As Boolean = False,
                                                      Optional ByVal isBackOffice As Boolean = False,
                                                      Optional ByVal optionalGroupId As Integer = 0) As Task(Of IEnumerable(Of _Optional))
        Try
            Dim lstOptionals As New List(Of _Optional)
            ' By default, rows whose Visibility is 0 are left out.
            Dim mySelectQuery = "Select * From Optionals Where Visibility <> 0"

            If isBackOffice = True Then
                ' Back office removes the only Where clause, so hidden modifiers are returned as
                ' well.
                mySelectQuery = mySelectQuery.Replace("Where Visibility <> 0", String.Empty)
            End If
            If optionalGroupId > 0 Then
                ' The joining word depends on whether a Where clause is still present. For
                ' example, group 5 gives "... Where Visibility <> 0 And OptionalGroupId =5"
                ' normally, and "... Where OptionalGroupId =5" in back office. A group id of 0 or
                ' less adds no group filter.
                mySelectQuery &= If(isBackOffice, " Where", " And") & " OptionalGroupId =" & optionalGroupId
            End If

            Dim connStr = ConnectionString.ConnString(False)
            Using myConnection = New SqlConnection(connStr)
                myConnection.Open()
                Dim myCommand = New SqlCommand(mySelectQuery, myConnection)
                Dim myReader As SqlDataReader = Await myCommand.ExecuteReaderAsync

                While Await myReader.ReadAsync()
                    ' The name is read once so that the initializer can test its length. An empty
                    ' name becomes "MODIFIER" below, just as a missing one does here.
                    Dim modifierName = Common.DbHelpers.StringOrDefault(myReader("OptionalName"), "MODIFIER")
                    Dim modifierPrepText = Common.DbHelpers.StringOrDefault(myReader("PrepText"), String.Empty)
                    ' ItemName copies the resolved OptionalName, and an empty PrepText falls back
                    ' to that name, so a row "Onion" with no prep text prints "Onion". A missing
                    ' Visibility is treated as 2, not 0.
                    Dim myOptional = New _Optional With {
                        .OptionalId = Common.DbHelpers.IntOrDefault(myReader("OptionalId"), 0),
                        .RevenueCenterId = Common.DbHelpers.IntOrDefault(myReader("RevenueCenterId"), 0),
                        .OptionalGroupId = Common.DbHelpers.IntOrDefault(myReader("OptionalGroupId"), 0),
                        .OptionalName = If(modifierName.Length > 0, modifierName, "MODIFIER"),
                        .ItemName = .OptionalName,
                        .Language2 = Common.DbHelpers.StringOrDefault(myReader("Language2"), String.Empty),
                        .PrepText = If(modifierPrepText.Length > 0, modifierPrepText, .OptionalName),
                        .Visibility = Common.DbHelpers.IntOrDefault(myReader("Visibility"), 2),
                        .OptionalType = Common.DbHelpers.IntOrDefault(myReader("OptionalType"), 0),
                        .ButtonPosition = Common.DbHelpers.IntOrDefault(myReader("ButtonPosition"), 0),
                        .StoreOnly = Common.DbHelpers.BoolOrDefault(myReader("StoreOnly"), False),
                        .WebOnly = Common.DbHelpers.BoolOrDefault(myReader("WebOnly"), False),
                        .Price = Common.DbHelpers.DoubleOrDefault(myReader("Price"), 0)
                        }
                    ' Each missing price level falls back to the base Price. With Price 1.50 and
                    ' PriceLevel3 empty, PriceLevel3 becomes 1.50, and with no Price at all every
                    ' level is 0.
                    myOptional.PriceLevel1 = Common.DbHelpers.DoubleOrDefault(myReader("PriceLevel1"), myOptional.Price.GetValueOrDefault())
                    myOptional.PriceLevel2 = Common.DbHelpers.DoubleOrDefault(myReader("PriceLevel2"), myOptional.Price.GetValueOrDefault())
                    myOptional.PriceLevel3 = Common.DbHelpers.DoubleOrDefault(myReader("PriceLevel3"), myOptional.Price.GetValueOrDefault())
                    myOptional.PriceLevel4 = Common.DbHelpers.DoubleOrDefault(myReader("PriceLevel4"), myOptional.Price.GetValueOrDefault())
                    myOptional.PriceLevel5 = Common.DbHelpers.DoubleOrDefault(myReader("PriceLevel5"), myOptional.Price.GetValueOrDefault())
                    myOptional.ButtonImageId = Common.DbHelpers.IntOrDefault(myReader("ButtonImageId"), 0)
                    myOptional.RecipeImageId = Common.DbHelpers.IntOrDefault(myReader("RecipeImageId"), 0)
                    myOptional.dnButtonBackground = Common.DbHelpers.StringOrDefault(myReader("dnButtonBackground"), "DarkSlateGray")
                    myOptional.dnButtonImagePathFill = Common.DbHelpers.StringOrDefault(myReader("dnButtonImagePathFill"), "White")
                    myOptional.dnButtonForeground = Common.DbHelpers.StringOrDefault(myReader("dnButtonForeground"), "White")
                    myOptional.dnImageType = Common.DbHelpers.IntOrDefault(myReader("dnImageType"), 0)
                    myOptional.dnImagePathId = Common.DbHelpers.IntOrDefault(myReader("dnImagePathId"), 0)
                    myOptional.ERPID = Common.DbHelpers.StringOrDefault(myReader("ERPID"), String.Empty)
                    myOptional.VectorImage = Common.DbHelpers.StringOrDefault(myReader("VectorImage"), String.Empty)
                    myOptional.BitmapImage = Common.DbHelpers.IsByteNullOrEmpty(myReader("BitmapImage"), Nothing)
                    ' Guid.Parse throws when the text is not a valid GUID. The catch block then
                    ' discards the whole list, not just this row.
                    myOptional.RowGuid = System.Guid.Parse(Common.DbHelpers.StringOrDefault(myReader("RowGuid"), String.Empty))
                    ' StoreId is read from the row only in call-center mode. Elsewhere it is
                    ' blanked.
                    If StartupParameters.IsCallCenter() Then myOptional.StoreId = Common.DbHelpers.StringOrDefault(myReader("StoreId"), String.Empty) Else myOptional.StoreId = ""
                    lstOptionals.Add(myOptional)
                End While

                myCommand.Dispose()
                myReader.Close()

                myConnection.Close()

                myConnection.Dispose()
                ' Returning inside the Using block still disposes the connection on the way out.
                Return lstOptionals
            End Using

        Catch ex As Exception
            ' Any failure, including a bad row, ends with the error logged and Nothing returned
            ' rather than a partial list. Callers must check for Nothing.
            Call WriteErrorLog(ex, "RegularMenuModifiers")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' get a list of all regular menu specials
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function RegularMenuSpecialsList(ByVal includeDisabled As Boolean) As Task(Of IEnumerable(Of RegularMenuSpecial))
        Try
            Dim lstSpecials As New List(Of RegularMenuSpecial)
            ' By default, only specials whose Disable column is 0 are loaded.
            Dim mySelectQuery = "Select * From RegularMenuSpecials Where Disable = 0"

            If includeDisabled = True Then
                ' The Replace text includes the leading space, so removing it leaves a plain
                ' "Select * From RegularMenuSpecials" that returns every special.
                mySelectQuery = mySelectQuery.Replace(" Where Disable = 0", String.Empty)
            End If
            Dim connStr = ConnectionString.ConnString(False)
            Using myConnection = New SqlConnection(connStr)
                myConnection.Open()
                Dim myCommand = New SqlCommand(mySelectQuery, myConnection)
                Dim myReader As SqlDataReader = Await myCommand.ExecuteReaderAsync

                While Await myReader.ReadAsync()
                    ' SpecialPriceId is converted with CInt without a default, so an empty value
                    ' throws and lands in the catch. Each time column yields both a TimeSpan built
                    ' from its hour, minute and second, which drops the date part, and a
                    ' culture-dependent short time string. For example, 17:30:00 gives TimeSpanOn
                    ' 17:30:00 and StartTime such as "5:30 PM". The fallback passed for an empty
                    ' time is the short time text of CDate(Nothing), which is midnight.
                    Dim mySpecial = New RegularMenuSpecial With {
                        .SpecialPriceId = CInt(myReader("SpecialPriceId")),
                        .RegularItemId = Common.DbHelpers.IntOrDefault(myReader("RegularItemId"), 0),
                        .TimeSpanOn = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(CDate(Common.DbHelpers.DateOrDefault(myReader("StartTime"), CDate(Nothing).ToShortTimeString))), Microsoft.VisualBasic.DateAndTime.Minute(CDate(Common.DbHelpers.DateOrDefault(myReader("StartTime"), CDate(Nothing).ToShortTimeString))), Microsoft.VisualBasic.DateAndTime.Second(CDate(Common.DbHelpers.DateOrDefault(myReader("StartTime"), CDate(Nothing).ToShortTimeString)))),
                        .StartTime = CDate(Common.DbHelpers.DateOrDefault(myReader("StartTime"), CDate(Nothing).ToShortTimeString)).ToShortTimeString,
                        .TimeSpanOff = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(CDate(Common.DbHelpers.DateOrDefault(myReader("EndTime"), CDate(Nothing).ToShortTimeString))), Microsoft.VisualBasic.DateAndTime.Minute(CDate(Common.DbHelpers.DateOrDefault(myReader("EndTime"), CDate(Nothing).ToShortTimeString))), Microsoft.VisualBasic.DateAndTime.Second(CDate(Common.DbHelpers.DateOrDefault(myReader("EndTime"), CDate(Nothing).ToShortTimeString)))),
                        .EndTime = CDate(Common.DbHelpers.DateOrDefault(myReader("EndTime"), CDate(Nothing).ToShortTimeString)).ToShortTimeString,
                        .DayOfWeek = Common.DbHelpers.IntOrDefault(myReader("DayOfWeek"), 0),
                        .PriceMethod = Common.DbHelpers.IntOrDefault(myReader("PriceMethod"), 0),
                        .Price = Common.DbHelpers.DoubleOrDefault(myReader("Price"), 0),
                        .ApplyDiscountOptionals = myReader("ApplyDiscountOptionals"),
                        .Disable = myReader("Disable"),
                        .SpecialType = Common.DbHelpers.IntOrDefault(myReader("SpecialType"), 0),
                        .MenuCategoryId = Common.DbHelpers.IntOrDefault(myReader("MenuCategoryId"), 0)
                    }
                    ' Outside call-center mode, StoreId is set to 0 instead of being read from the
                    ' row.
                    If StartupParameters.IsCallCenter() Then mySpecial.StoreId = Common.DbHelpers.StringOrDefault(myReader("StoreId"), String.Empty) Else mySpecial.StoreId = 0
                    lstSpecials.Add(mySpecial)
                End While

                myCommand.Dispose()
                myReader.Close()

                myConnection.Close()

                myConnection.Dispose()

                Return lstSpecials
            End Using

        Catch ex As Exception
            ' Any failure, including a bad row, ends with the error logged and Nothing returned.
            Call WriteErrorLog(ex, "RegularMenuSpecialsList")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates an instance of MenuCategory object in the AppDbContext if it doesn't exist, else does an update
    ''' </summary>
    ''' <param name="menuCategory">MenuCategory object to be added or updated in the AppDbContext</param>
    ''' <returns></returns>
    Public Shared Async Function UpdateMenuCategory(menuCategory As MenuCategory) As Task(Of Integer)
        Try
            Using _appDbContext As New AppDBContext
                ' An id of 0 marks a new category, which Add queues for insert.
                If menuCategory.MenuCategoryId = 0 Then
                    _appDbContext.MenuCategories.Add(menuCategory)
                Else
                    ' Marking the entity Modified attaches it and writes every mapped column on
                    ' save, not only the ones that changed. An id with no matching row makes the
                    ' save fail and go to the catch.
                    _appDbContext.Entry(menuCategory).State = EntityState.Modified
                End If

                Await _appDbContext.SaveChangesAsync()

                ' After an insert, this returns the key the save wrote back to the entity when the
                ' database generates it. After an update, it returns the id the caller supplied.
                Return menuCategory.MenuCategoryId
            End Using

        Catch ex As Exception
            Call WriteErrorLog(ex, "UpdateMenuCategory")
            ' Nothing converts to 0 for the Integer result, which is the same value used above to
            ' mean a new category.
            Return Nothing
        End Try
    End Function
End Class
