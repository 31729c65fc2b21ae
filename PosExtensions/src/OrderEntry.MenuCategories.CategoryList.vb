' Loads menu categories from the MenuCategories table into MenuCategory objects, and finds the
' category that a regular menu item belongs to. MenuCategoriesList uses its flags to pick one of
' three queries. It reads the rows in order and fills each object field by field, with a fallback
' for each column, then trims upcharge prefixes and suffixes and replaces colors that fail
' validation. MenuCategoryIdFromRegularMenuItemId runs a parameterized lookup against RegularMenu.
' Both methods open their own connection from ConnString, log any exception through ErrorLog and
' return Nothing or 0 rather than throwing.
Imports Microsoft.VisualBasic
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports PosExtensions.Utilities

Partial Public Class OrderEntry
  ''' <summary>
  ''' With includeAll False, only visible or retail categories come back, ordered by ButtonPosition,
  ''' and barMenuOnly is ignored. With includeAll True, every category comes back ordered by name,
  ''' or only MenuTypeId 2 rows when barMenuOnly is also set. A failure returns Nothing rather than
  ''' an empty list, so callers must check for both.
  ''' </summary>
  Public Shared Async Function MenuCategoriesList(Optional skipBuiltInImages As Boolean = False,
                                            Optional includeAll As Boolean = False,
                                            Optional barMenuOnly As Boolean = False) As Task(Of IEnumerable(Of MenuCategory))
    Dim foundReader As SqlDataReader
    Dim MenuCategoryList As List(Of MenuCategory)

    Try
      Dim query As String = String.Empty
      MenuCategoryList = New List(Of MenuCategory)
      If includeAll Then
        query = "Select * From MenuCategories Order By MenuCategoryName"
        If barMenuOnly Then
          query = "Select * From MenuCategories Where MenuTypeId = 2 Order By MenuCategoryName"
        End If
      Else
        ' A row passes if either Visibility or IsRetail is non-zero, so a hidden retail category
        ' is still listed.
        query = "Select * From MenuCategories Where (Visibility<>0) Or (IsRetail<>0) Order By ButtonPosition"
      End If

      Using _connSql As New SqlConnection(ConnString)
        _connSql.Open()
        Dim cmdSql As New SqlCommand(query, _connSql)
        foundReader = Await cmdSql.ExecuteReaderAsync
        While Await foundReader.ReadAsync
          Dim mc As New MenuCategory
          With mc
            ' Each XOrDefault call supplies its second argument as the value used when the column
            ' gives nothing usable, so every field below has a defined fallback.
            .MenuCategoryId = IntOrDefault(foundReader("MenuCategoryId"), 0)
            .MenuCategoryName = StringOrDefault(foundReader("MenuCategoryName"), "NULL")
            .ItemName = .MenuCategoryName 'needed for menuItem


            ' The fallback is the MenuCategoryId set two lines above, so that assignment must stay
            ' first. A row with id 7 and no position gets ButtonPosition 7.
            .ButtonPosition = IntOrDefault(foundReader("ButtonPosition"), .MenuCategoryId)
            .MenuId = IntOrDefault(foundReader("MenuId"), 1)
            .MenuTypeId = IntOrDefault(foundReader("MenuTypeId"), 1)
            .Visibility = IntOrDefault(foundReader("Visibility"), 2)
            .ButtonImageId = IntOrDefault(foundReader("ButtonImageId"), 0)

            .TakeoutNonTaxable = BoolOrDefault(foundReader("TakeoutNonTaxable"), False)

            .MinimumAgeVerification = IntOrDefault(foundReader("MinimumAgeVerification"), 0)
            .Day1 = BoolOrDefault(foundReader("Day1"), True)
            .Day2 = BoolOrDefault(foundReader("Day2"), True)
            .Day3 = BoolOrDefault(foundReader("Day3"), True)
            .Day4 = BoolOrDefault(foundReader("Day4"), True)
            .Day5 = BoolOrDefault(foundReader("Day5"), True)
            .Day6 = BoolOrDefault(foundReader("Day6"), True)
            .Day7 = BoolOrDefault(foundReader("Day7"), True)
            'added as pos will be saving menucats as timespans instead
            'we use the oldTimeStamp as the default value in-case the timespan value 
            'has not yet been populated.
            Dim oldTimeStampOn As Date = DateOrDefault(foundReader("TimeOn"), CDate(Date.MinValue.ToShortTimeString))
            .TimeSpanOn = New TimeSpan(Hour(oldTimeStampOn), Minute(oldTimeStampOn), Second(oldTimeStampOn))
            .TimeOn = CDate(oldTimeStampOn.ToShortTimeString)

            ' Same conversion as TimeOn, so an empty TimeOff also becomes midnight.
            Dim oldTimeStampOff As Date = DateOrDefault(foundReader("TimeOff"), CDate(Date.MinValue.ToShortTimeString))
            .TimeSpanOff = New TimeSpan(Hour(oldTimeStampOff), Minute(oldTimeStampOff), Second(oldTimeStampOff))
            .TimeOff = CDate(oldTimeStampOff.ToShortTimeString)

            .Markup = DoubleOrDefault(foundReader("Markup"), 1)

            .TaxRateId = IntOrDefault(foundReader("TaxRateId"), 1)

            .Upcharge1 = BoolOrDefault(foundReader("Upcharge1"), False)
            .Upcharge1Desc = StringOrDefault(foundReader("Upcharge1Desc"), "-")
            .Upcharge1Prefix = StringOrDefault(foundReader("Upcharge1Prefix"), "-")
            .Upcharge1Suffix = StringOrDefault(foundReader("Upcharge1Suffix"), "-")
            ' Replace removes every case-sensitive "na" anywhere in the string, not only a value
            ' equal to "na". So "na" becomes empty and "Banana" becomes "Ba", while the "-"
            ' fallback for a null column is kept. Upcharges 2 to 6 follow the same pattern.
            .Upcharge1Prefix = .Upcharge1Prefix.Replace("na", String.Empty)
            .Upcharge1Suffix = .Upcharge1Suffix.Replace("na", String.Empty)

            .Upcharge2 = BoolOrDefault(foundReader("Upcharge2"), False)
            .Upcharge2Desc = StringOrDefault(foundReader("Upcharge2Desc"), "-")
            .Upcharge2Prefix = StringOrDefault(foundReader("Upcharge2Prefix"), "-")
            .Upcharge2Suffix = StringOrDefault(foundReader("Upcharge2Suffix"), "-")
            .Upcharge2Prefix = .Upcharge2Prefix.Replace("na", String.Empty)
            .Upcharge2Suffix = .Upcharge2Suffix.Replace("na", String.Empty)

            .Upcharge3 = BoolOrDefault(foundReader("Upcharge3"), False)
            .Upcharge3Desc = StringOrDefault(foundReader("Upcharge3Desc"), "-")
            .Upcharge3Prefix = StringOrDefault(foundReader("Upcharge3Prefix"), "-")
            .Upcharge3Suffix = StringOrDefault(foundReader("Upcharge3Suffix"), "-")
            .Upcharge3Prefix = .Upcharge3Prefix.Replace("na", String.Empty)
            .Upcharge3Suffix = .Upcharge3Suffix.Replace("na", String.Empty)

            .Upcharge4 = BoolOrDefault(foundReader("Upcharge4"), False)
            .Upcharge4Desc = StringOrDefault(foundReader("Upcharge4Desc"), "-")
            .Upcharge4Prefix = StringOrDefault(foundReader("Upcharge4Prefix"), "-")
            .Upcharge4Suffix = StringOrDefault(foundReader("Upcharge4Suffix"), "-")
            .Upcharge4Prefix = .Upcharge4Prefix.Replace("na", String.Empty)
            .Upcharge4Suffix = .Upcharge4Suffix.Replace("na", String.Empty)

            .Upcharge5 = BoolOrDefault(foundReader("Upcharge5"), False)
            .Upcharge5Desc = StringOrDefault(foundReader("Upcharge5Desc"), "-")
            .Upcharge5Prefix = StringOrDefault(foundReader("Upcharge5Prefix"), "-")
            .Upcharge5Suffix = StringOrDefault(foundReader("Upcharge5Suffix"), "-")
            .Upcharge5Prefix = .Upcharge5Prefix.Replace("na", String.Empty)
            .Upcharge5Suffix = .Upcharge5Suffix.Replace("na", String.Empty)

            .Upcharge6 = BoolOrDefault(foundReader("Upcharge6"), False)
            .Upcharge6Desc = StringOrDefault(foundReader("Upcharge6Desc"), "-")
            .Upcharge6Prefix = StringOrDefault(foundReader("Upcharge6Prefix"), "-")
            .Upcharge6Suffix = StringOrDefault(foundReader("Upcharge6Suffix"), "-")
            .Upcharge6Prefix = .Upcharge6Prefix.Replace("na", String.Empty)
            .Upcharge6Suffix = .Upcharge6Suffix.Replace("na", String.Empty)

            .ExcludeFromSpecialPricing = BoolOrDefault(foundReader("ExcludeFromSpecialPricing"), False)

            .ExcludeFromEventPricing = BoolOrDefault(foundReader("ExcludeFromEventPricing"), False)

            ' A missing inventory multiplier falls back to 1 for each of the six upcharges.
            .Upcharge1Inventory = DoubleOrDefault(foundReader("Upcharge1Inventory"), 1)
            .Upcharge2Inventory = DoubleOrDefault(foundReader("Upcharge2Inventory"), 1)
            .Upcharge3Inventory = DoubleOrDefault(foundReader("Upcharge3Inventory"), 1)
            .Upcharge4Inventory = DoubleOrDefault(foundReader("Upcharge4Inventory"), 1)
            .Upcharge5Inventory = DoubleOrDefault(foundReader("Upcharge5Inventory"), 1)
            .Upcharge6Inventory = DoubleOrDefault(foundReader("Upcharge6Inventory"), 1)

            .Availability = IntOrDefault(foundReader("Availability"), 0)
            .WebDescription = StringOrDefault(foundReader("WebDescription"), "")

            .AlwaysShowBarModifiers = BoolOrDefault(foundReader("AlwaysShowBarModifiers"), False)
            .VectorImage = StringOrDefault(foundReader("VectorImage"), String.Empty)


            .BitmapImage = IsByteNullOrEmpty(foundReader("BitmapImage"), Nothing)

            ' Without stored values, the button grid falls back to 3 columns by 4 rows.
            .VisibleColumns = IntOrDefault(foundReader("VisibleColumns"), 3)
            .VisibleRows = IntOrDefault(foundReader("VisibleRows"), 4)
            .IsRetail = BoolOrDefault(foundReader("IsRetail"), False) 'Default to false if nothing. Customers may go back to a version that does not support it

            ' A null column and a string that MiscUtilities.IsColor rejects both end up as the
            ' same default color. The two color fields that follow are handled the same way.
            .dnButtonBackground = StringOrDefault(foundReader("dnButtonBackground"), "DarkSlateGray")
            If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"

            .dnButtonImagePathFill = StringOrDefault(foundReader("dnButtonImagePathFill"), "White")
            If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"

            .dnButtonForeground = StringOrDefault(foundReader("dnButtonForeground"), "White")
            If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"

            .dnImageType = IntOrDefault(foundReader("dnImageType"), 0)
            .dnImagePathId = IntOrDefault(foundReader("dnImagePathId"), 0)

            ' The originals are copied after validation, so they hold the cleaned colors, not the
            ' raw column values.
            .OriginaldnButtonBackground = .dnButtonBackground
            .OriginaldnButtonForeground = .dnButtonForeground
            ' If() evaluates only the chosen branch, so the StoreId column is read only in call
            ' center mode. Other databases get "0" and never touch that column.
            .StoreId = If(StartupParameters.IsCallCenter, StringOrDefault(foundReader("StoreId"), String.Empty), 0.ToString) 'Could create issues with other customers that do not use menuCat.StoreId
          End With
          MenuCategoryList.Add(mc)

        End While
        ' These explicit closes run before Return; the Using block still disposes the connection
        ' when it exits.
        cmdSql.Dispose()
        foundReader.Close()
        _connSql.Close()
        _connSql.Dispose()
        Return MenuCategoryList
      End Using

    Catch ex As Exception
      ' Any exception is logged, including a column missing from the result set, which the
      ' reader's indexer raises. The partly built list is discarded and Nothing is returned.
      ErrorLog.WriteErrorLog(ex)
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' Returns the MenuCategoryId of the RegularMenu row for regularItemId. The result is 0 when
  ''' there is no matching row, when the column is null or when any error occurs.
  ''' </summary>
  Public Shared Async Function MenuCategoryIdFromRegularMenuItemId(regularItemId As Integer) As Task(Of Integer)
    Dim foundReader As SqlDataReader
    Dim _menucategoryId As Integer

    Try
      Dim query As String = String.Empty
      _menucategoryId = 0

      query = "SELECT MenuCategoryId From RegularMenu Where RegularItemId = @RegularItemId"
      Using _connSql As New SqlConnection(ConnString)
        _connSql.Open()
        Dim cmdSql As New SqlCommand(query, _connSql)
        ' The item id is bound as a parameter instead of being joined into the SQL text.
        cmdSql.Parameters.AddWithValue("@RegularItemId", regularItemId)
        foundReader = Await cmdSql.ExecuteReaderAsync
        ' If several rows match, each read overwrites the previous one, so the last row returned
        ' wins.
        While Await foundReader.ReadAsync
          _menucategoryId = IntOrDefault(foundReader("MenuCategoryId"), 0)
        End While
        cmdSql.Dispose()
        foundReader.Close()
        _connSql.Close()
        _connSql.Dispose()
        Return _menucategoryId
      End Using

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Returning 0 makes an error look the same as a missing item to the caller; only the error
      ' log tells them apart.
      Return 0
    End Try
  End Function
End Class
