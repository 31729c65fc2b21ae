Imports Microsoft.VisualBasic
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports PosExtensions.Utilities

Partial Public Class OrderEntry
  ''' <summary>
  ''' Loads menu categories with defaults filled in for NULL columns. On any error it logs and
  ''' returns Nothing rather than an empty list, so callers must check for Nothing.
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
        ' barMenuOnly only takes effect together with includeAll; without includeAll it is
        ' ignored.
        If barMenuOnly Then
          query = "Select * From MenuCategories Where MenuTypeId = 2 Order By MenuCategoryName"
        End If
      Else
        ' The default list keeps hidden categories that are retail and is ordered by
        ' ButtonPosition rather than by name.
        query = "Select * From MenuCategories Where (Visibility<>0) Or (IsRetail<>0) Order By ButtonPosition"
      End If

      Dim _connSql As New SqlConnection(ConnString)
      _connSql.Open()
      Dim cmdSql As New SqlCommand(query, _connSql)
      foundReader = Await cmdSql.ExecuteReaderAsync
      While Await foundReader.ReadAsync
        Dim mc As New MenuCategory
        With mc
          .MenuCategoryId = IsIntNullOrEmpty(foundReader("MenuCategoryId"), 0)
          .MenuCategoryName = IsStringNullOrEmpty(foundReader("MenuCategoryName"), "NULL")
          .ItemName = .MenuCategoryName 'needed for menuItem


          ' When no position is stored, the category id is used, so such categories still get a
          ' distinct order.
          .ButtonPosition = IsIntNullOrEmpty(foundReader("ButtonPosition"), .MenuCategoryId)
          .MenuId = IsIntNullOrEmpty(foundReader("MenuId"), 1)
          .MenuTypeId = IsIntNullOrEmpty(foundReader("MenuTypeId"), 1)
          .Visibility = IsIntNullOrEmpty(foundReader("Visibility"), 2)
          .ButtonImageId = IsIntNullOrEmpty(foundReader("ButtonImageId"), 0)

          .TakeoutNonTaxable = IsBoolNullOrEmpty(foundReader("TakeoutNonTaxable"), False)

          .MinimumAgeVerification = IsIntNullOrEmpty(foundReader("MinimumAgeVerification"), 0)
          .Day1 = IsBoolNullOrEmpty(foundReader("Day1"), True)
          .Day2 = IsBoolNullOrEmpty(foundReader("Day2"), True)
          .Day3 = IsBoolNullOrEmpty(foundReader("Day3"), True)
          .Day4 = IsBoolNullOrEmpty(foundReader("Day4"), True)
          .Day5 = IsBoolNullOrEmpty(foundReader("Day5"), True)
          .Day6 = IsBoolNullOrEmpty(foundReader("Day6"), True)
          .Day7 = IsBoolNullOrEmpty(foundReader("Day7"), True)
          'added as pos will be saving menucats as timespans instead
          'we use the oldTimeStamp as the default value in-case the timespan value 
          'has not yet been populated.
          Dim oldTimeStampOn As Date = IsDateNullOrEmpty(foundReader("TimeOn"), CDate(Date.MinValue.ToShortTimeString))
          ' Only hours, minutes and seconds are copied, so the date part and any milliseconds are
          ' dropped, e.g. 14:30:45.200 gives 14:30:45.
          .TimeSpanOn = New TimeSpan(Hour(oldTimeStampOn), Minute(oldTimeStampOn), Second(oldTimeStampOn))
          ' TimeOn is round-tripped through the current culture's short time format, so it keeps
          ' only what that format shows and can differ from TimeSpanOn in seconds.
          .TimeOn = CDate(oldTimeStampOn.ToShortTimeString)

          Dim oldTimeStampOff As Date = IsDateNullOrEmpty(foundReader("TimeOff"), CDate(Date.MinValue.ToShortTimeString))
          .TimeSpanOff = New TimeSpan(Hour(oldTimeStampOff), Minute(oldTimeStampOff), Second(oldTimeStampOff))
          .TimeOff = CDate(oldTimeStampOff.ToShortTimeString)

          .Markup = IsDoubleNullOrEmpty(foundReader("Markup"), 1)

          .TaxRateId = IsIntNullOrEmpty(foundReader("TaxRateId"), 1)

          .Upcharge1 = IsBoolNullOrEmpty(foundReader("Upcharge1"), False)
          .Upcharge1Desc = IsStringNullOrEmpty(foundReader("Upcharge1Desc"), "-")
          .Upcharge1Prefix = IsStringNullOrEmpty(foundReader("Upcharge1Prefix"), "-")
          .Upcharge1Suffix = IsStringNullOrEmpty(foundReader("Upcharge1Suffix"), "-")
          ' Replace removes every lowercase "na" anywhere in the text, not just a whole "na"
          ' value, so "na" becomes empty and "banana" becomes "ba"; "NA" is left as is and the "-"
          ' default survives.
          .Upcharge1Prefix = .Upcharge1Prefix.Replace("na", String.Empty)
          .Upcharge1Suffix = .Upcharge1Suffix.Replace("na", String.Empty)

          .Upcharge2 = IsBoolNullOrEmpty(foundReader("Upcharge2"), False)
          .Upcharge2Desc = IsStringNullOrEmpty(foundReader("Upcharge2Desc"), "-")
          .Upcharge2Prefix = IsStringNullOrEmpty(foundReader("Upcharge2Prefix"), "-")
          .Upcharge2Suffix = IsStringNullOrEmpty(foundReader("Upcharge2Suffix"), "-")
          .Upcharge2Prefix = .Upcharge2Prefix.Replace("na", String.Empty)
          .Upcharge2Suffix = .Upcharge2Suffix.Replace("na", String.Empty)

          .Upcharge3 = IsBoolNullOrEmpty(foundReader("Upcharge3"), False)
          .Upcharge3Desc = IsStringNullOrEmpty(foundReader("Upcharge3Desc"), "-")
          .Upcharge3Prefix = IsStringNullOrEmpty(foundReader("Upcharge3Prefix"), "-")
          .Upcharge3Suffix = IsStringNullOrEmpty(foundReader("Upcharge3Suffix"), "-")
          .Upcharge3Prefix = .Upcharge3Prefix.Replace("na", String.Empty)
          .Upcharge3Suffix = .Upcharge3Suffix.Replace("na", String.Empty)

          .Upcharge4 = IsBoolNullOrEmpty(foundReader("Upcharge4"), False)
          .Upcharge4Desc = IsStringNullOrEmpty(foundReader("Upcharge4Desc"), "-")
          .Upcharge4Prefix = IsStringNullOrEmpty(foundReader("Upcharge4Prefix"), "-")
          .Upcharge4Suffix = IsStringNullOrEmpty(foundReader("Upcharge4Suffix"), "-")
          .Upcharge4Prefix = .Upcharge4Prefix.Replace("na", String.Empty)
          .Upcharge4Suffix = .Upcharge4Suffix.Replace("na", String.Empty)

          .Upcharge5 = IsBoolNullOrEmpty(foundReader("Upcharge5"), False)
          .Upcharge5Desc = IsStringNullOrEmpty(foundReader("Upcharge5Desc"), "-")
          .Upcharge5Prefix = IsStringNullOrEmpty(foundReader("Upcharge5Prefix"), "-")
          .Upcharge5Suffix = IsStringNullOrEmpty(foundReader("Upcharge5Suffix"), "-")
          .Upcharge5Prefix = .Upcharge5Prefix.Replace("na", String.Empty)
          .Upcharge5Suffix = .Upcharge5Suffix.Replace("na", String.Empty)

          .Upcharge6 = IsBoolNullOrEmpty(foundReader("Upcharge6"), False)
          .Upcharge6Desc = IsStringNullOrEmpty(foundReader("Upcharge6Desc"), "-")
          .Upcharge6Prefix = IsStringNullOrEmpty(foundReader("Upcharge6Prefix"), "-")
          .Upcharge6Suffix = IsStringNullOrEmpty(foundReader("Upcharge6Suffix"), "-")
          .Upcharge6Prefix = .Upcharge6Prefix.Replace("na", String.Empty)
          .Upcharge6Suffix = .Upcharge6Suffix.Replace("na", String.Empty)

          .ExcludeFromSpecialPricing = IsBoolNullOrEmpty(foundReader("ExcludeFromSpecialPricing"), False)

          .ExcludeFromEventPricing = IsBoolNullOrEmpty(foundReader("ExcludeFromEventPricing"), False)

          .Upcharge1Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge1Inventory"), 1)
          .Upcharge2Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge2Inventory"), 1)
          .Upcharge3Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge3Inventory"), 1)
          .Upcharge4Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge4Inventory"), 1)
          .Upcharge5Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge5Inventory"), 1)
          .Upcharge6Inventory = IsDoubleNullOrEmpty(foundReader("Upcharge6Inventory"), 1)

          .Availability = IsIntNullOrEmpty(foundReader("Availability"), 0)
          .WebDescription = IsStringNullOrEmpty(foundReader("WebDescription"), "")

          .AlwaysShowBarModifiers = IsBoolNullOrEmpty(foundReader("AlwaysShowBarModifiers"), False)
          .VectorImage = IsStringNullOrEmpty(foundReader("VectorImage"), String.Empty)


          .BitmapImage = IsByteNullOrEmpty(foundReader("BitmapImage"), Nothing)

          .VisibleColumns = IsIntNullOrEmpty(foundReader("VisibleColumns"), 3)
          .VisibleRows = IsIntNullOrEmpty(foundReader("VisibleRows"), 4)
          .IsRetail = IsBoolNullOrEmpty(foundReader("IsRetail"), False) 'Default to false if nothing. Customers may go back to a version that does not support it

          .dnButtonBackground = IsStringNullOrEmpty(foundReader("dnButtonBackground"), "DarkSlateGray")
          ' An unrecognised color name falls back to the same default as a NULL value.
          If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"

          .dnButtonImagePathFill = IsStringNullOrEmpty(foundReader("dnButtonImagePathFill"), "White")
          If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"

          .dnButtonForeground = IsStringNullOrEmpty(foundReader("dnButtonForeground"), "White")
          If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"

          .dnImageType = IsIntNullOrEmpty(foundReader("dnImageType"), 0)
          .dnImagePathId = IsIntNullOrEmpty(foundReader("dnImagePathId"), 0)

          ' The originals are copied after the color check, so they hold the corrected colors, not
          ' the raw column values.
          .OriginaldnButtonBackground = .dnButtonBackground
          .OriginaldnButtonForeground = .dnButtonForeground
          ' If() short-circuits, so the StoreId column is read only in call center mode; every
          ' other store gets "0".
          .StoreId = If(StartupParameters.IsCallCenter, IsStringNullOrEmpty(foundReader("StoreId"), String.Empty), 0.ToString) 'Could create issues with other customers that do not use menuCat.StoreId
        End With
        MenuCategoryList.Add(mc)

      End While
      cmdSql.Dispose()
      foundReader.Close()
      _connSql.Close()
      _connSql.Dispose()
      Return MenuCategoryList

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Nothing here tells callers a failure apart from an empty list, which is returned as an
      ' empty collection.
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' Returns the category id of a regular menu item, or 0 when the item has no row, the column is
  ''' NULL, or the query fails.
  ''' </summary>
  Public Shared Async Function MenuCategoryIdFromRegularMenuItemId(regularItemId As Integer) As Task(Of Integer)
    Dim foundReader As SqlDataReader
    Dim _menucategoryId As Integer

    Try
      Dim query As String = String.Empty
      _menucategoryId = 0

      query = "SELECT MenuCategoryId From RegularMenu Where RegularItemId = @RegularItemId"
      Dim _connSql As New SqlConnection(ConnString)
      _connSql.Open()
      Dim cmdSql As New SqlCommand(query, _connSql)
      cmdSql.Parameters.AddWithValue("@RegularItemId", regularItemId)
      foundReader = Await cmdSql.ExecuteReaderAsync
      ' If several rows match, the last row read wins.
      While Await foundReader.ReadAsync
        _menucategoryId = IsIntNullOrEmpty(foundReader("MenuCategoryId"), 0)
      End While
      cmdSql.Dispose()
      foundReader.Close()
      _connSql.Close()
      _connSql.Dispose()
      Return _menucategoryId

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return 0
    End Try
  End Function
End Class
