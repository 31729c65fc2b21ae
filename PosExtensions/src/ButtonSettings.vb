' Reads and writes how a point-of-sale button looks for several item kinds, each kept in its own
' table with its own key column. GetButtonSettings picks a query for the kind, runs it through
' ADO.NET and maps the row into a settings object, filling in defaults for null columns.
' SaveVectorImage and SaveMenuItemBitmapImage use the Entity Framework context instead: each loads
' the matching entity, changes one image field and saves it. All three methods are shared, keep no
' state between calls, and catch any exception, log it and return a failure value instead of
' throwing.
Imports System.Data.Entity

Public Class ButtonSettings

    ''' <summary>
    ''' Returns the button colours, image settings and caption for one item, or Nothing if anything
    ''' fails.
    ''' </summary>
    Public Shared Async Function GetButtonSettings(ByVal itemType As LormeTia.Enums.eItemTypeId, ByVal itemId As Integer) As Task(Of LormeTia.ButtonSettingsInfo)
        Try

            ' If itemType matches no case this stays empty, so the command fails when the reader
            ' is opened and the Catch returns Nothing.
            Dim sSql As String = String.Empty
            Dim oButtonSettings As New LormeTia.ButtonSettingsInfo

            Select Case itemType
                Case LormeTia.Enums.eItemTypeId.MenuItem
                    ' Each query gives its name column the alias ButtonText and uses the same
                    ' column names, so one reading loop below serves every kind.
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, BarMenuItem As ButtonText From BarMenu Where BarItemId = @itemId"
                Case LormeTia.Enums.eItemTypeId.Modifier
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, BarOptionalName As ButtonText From BarOptionals Where BarOptionalId = @itemId"
                Case LormeTia.Enums.eItemTypeId.PrepItem
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, BarPrepName As ButtonText From BarPrep Where BarPrepId = @itemId"
                Case LormeTia.Enums.eItemTypeId.RestaurantMenuItem
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, ItemName As ButtonText From RegularMenu Where RegularItemId = @itemId"
                Case LormeTia.Enums.eItemTypeId.RestaurantModifier
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, OptionalName As ButtonText From Optionals Where OptionalId = @itemId"
                Case LormeTia.Enums.eItemTypeId.ModifierLevel
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, ButtonCaption As ButtonText From OptionalLevels Where OptionalLevelId = @itemId"
                Case LormeTia.Enums.eItemTypeId.ModifierGroup
                    ' Modifier groups have no image columns, so this query supplies constants
                    ' instead: image type 0, path id 0 and a 'Transparent' fill. It has no
                    ' BitmapImage or VectorImage, which the loop must not read for this kind.
                    sSql = "Select dnBackground As dnButtonBackground, dnForeground As dnButtonForeground, 0 As dnImageType, 0 As dnImagePathId, 'Transparent' As dnButtonImagePathFill, OptionalGroupDescription As ButtonText " &
                        "From OptionalGroups Where OptionalGroupId = @itemId"
                Case LormeTia.Enums.eItemTypeId.Category
                    sSql = "Select BitmapImage, VectorImage, dnButtonBackground, dnButtonImagePathFill, dnButtonForeground, dnImageType, dnImagePathId, ButtonImageId, MenuCategoryName As ButtonText From MenuCategories Where MenuCategoryId = @itemId"

            End Select


            Using oConn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                oConn.Open()
                Using oCmd As New SqlClient.SqlCommand(sSql, oConn)
                    ' The id goes in as a parameter, not into the SQL text.
                    oCmd.Parameters.AddWithValue("@itemId", itemId)

                    Using oReader As SqlClient.SqlDataReader = Await oCmd.ExecuteReaderAsync
                        ' Each query matches on a single key column, so normally one row is read.
                        ' If several rows matched, the last row read would set the fields. With no
                        ' row, the object created above is returned without any database values.
                        Do While Await oReader.ReadAsync = True

                            '99 percent of the time ButtonImageSettings should be used for the image.  dnButtonImagePathFill exists to support some unique categories
                            oButtonSettings.dnButtonBackground = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("dnButtonBackground")), oReader.Item("dnButtonBackground"), "Blue")
                            ' Each null column falls back to a fixed value. A null foreground
                            ' becomes "White", just as a null background on the line above becomes
                            ' "Blue".
                            oButtonSettings.dnButtonForeground = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("dnButtonForeground")), oReader.Item("dnButtonForeground"), "White")
                            oButtonSettings.dnImageType = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("dnImageType")), oReader.Item("dnImageType"), 0)
                            oButtonSettings.dnImagePathId = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("dnImagePathId")), oReader.Item("dnImagePathId"), 0)
                            ' Defaults to "White" when null. Groups never reach this default
                            ' because their query always returns 'Transparent'.
                            oButtonSettings.dnImageFill = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("dnButtonImagePathFill")), oReader.Item("dnButtonImagePathFill"), "White")
                            ' A null caption becomes an empty string, so callers get a string and
                            ' not a DBNull.
                            oButtonSettings.ButtonText = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("ButtonText")), oReader.Item("ButtonText"), "")
                            ' Reading BitmapImage or VectorImage from the group query would throw,
                            ' because those columns are not in its result set.
                            If itemType <> LormeTia.Enums.eItemTypeId.ModifierGroup Then
                                oButtonSettings.BitmapImage = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("BitmapImage")), oReader.Item("BitmapImage"), Nothing)
                                ' A null vector image becomes an empty string, while a null bitmap
                                ' becomes Nothing. Groups get Nothing for both.
                                oButtonSettings.VectorImage = If(Not Common.DbHelpers.IsDBNullStd(oReader.Item("VectorImage")), oReader.Item("VectorImage"), "")
                            Else
                                oButtonSettings.BitmapImage = Nothing
                                oButtonSettings.VectorImage = Nothing
                            End If
                            ' Turned off for groups because they have no stored image that could
                            ' be switched between bitmap and vector.
                            If itemType = LormeTia.Enums.eItemTypeId.ModifierGroup Then
                                oButtonSettings.ImageTypeComboEnabled = False
                            Else
                                oButtonSettings.ImageTypeComboEnabled = True
                            End If

                        Loop
                        oCmd.Dispose()
                        oReader.Close()
                        oConn.Close()
                        oConn.Dispose()
                    End Using
                End Using
            End Using
            Return oButtonSettings


        Catch ex As Exception
            ' Logs the exception with the method name. Returning Nothing tells the caller the read
            ' failed.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetButtonSettings", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Settings\ButtonSettings.vb", 72)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Stores vector image text on one item through the Entity Framework context. Returns True once
    ''' SaveChangesAsync completes and False on any exception. A ModifierGroup, or a kind with no
    ''' case, changes nothing and still returns True.
    ''' </summary>
    Public Shared Async Function SaveVectorImage(ByVal itemType As LormeTia.Enums.eItemTypeId, ByVal itemId As Integer, ByVal vectorImage As String) As Task(Of Boolean)
        Try

            Using appContext As New LormeTia.AppDBContext
                Select Case itemType

                    Case LormeTia.Enums.eItemTypeId.MenuItem
                        ' FirstOrDefault loads the entity into the context's change tracking, so
                        ' setting VectorImage marks it modified. If no row has this id,
                        ' FirstOrDefault gives Nothing, setting the property throws
                        ' NullReferenceException, and the method returns False.
                        appContext.BarMenuItems.Where(Function(x) x.BarItemId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.Modifier
                        appContext.BarModifiers.Where(Function(x) x.BarOptionalId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.PrepItem
                        appContext.BarPrepItems.Where(Function(x) x.BarPrepId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.RestaurantMenuItem
                        appContext.RegularMenuItems.Where(Function(x) x.RegularItemId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.RestaurantModifier
                        appContext.Optionals.Where(Function(x) x.OptionalId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.ModifierLevel
                        appContext.OptionalLevels.Where(Function(x) x.OptionalLevelId = itemId).FirstOrDefault.VectorImage = vectorImage
                    Case LormeTia.Enums.eItemTypeId.Category
                        appContext.MenuCategories.Where(Function(x) x.MenuCategoryId = itemId).FirstOrDefault.VectorImage = vectorImage

                End Select
                ' One save writes the single property change made in whichever case ran.
                Await appContext.SaveChangesAsync
            End Using
            Return True
        Catch ex As Exception
            ' Any failure is logged and reported only as False.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveVectorImage", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Settings\ButtonSettings.vb", 111)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other two methods, this one takes itemId first and itemType second. It stores the
    ''' bitmap object on one item and returns that item's key. The result is 0 after any exception,
    ''' and also when no case matches, such as ModifierGroup, because the function then ends without
    ''' a Return.
    ''' </summary>
    Public Shared Async Function SaveMenuItemBitmapImage(ByVal itemId As Integer, ByVal itemType As LormeTia.Enums.eItemTypeId, ByVal bitMapImage As Object) As Task(Of Integer)
        Try
            Using appContext As New LormeTia.AppDBContext
                Select Case itemType
                    Case LormeTia.Enums.eItemTypeId.MenuItem
                        Dim oItem As LormeTia.BarMenu
                        ' FirstOrDefaultAsync comes from the System.Data.Entity import. A missing
                        ' row gives Nothing, so the next line throws and the Catch returns 0.
                        oItem = Await appContext.BarMenuItems.FirstOrDefaultAsync(Function(x) x.BarItemId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        ' The key is read back from the saved entity. It equals itemId because the
                        ' entity was found by that key.
                        Return oItem.BarItemId
                    Case LormeTia.Enums.eItemTypeId.Modifier
                        Dim oItem As LormeTia.BarOptional
                        oItem = Await appContext.BarModifiers.FirstOrDefaultAsync(Function(x) x.BarOptionalId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.BarOptionalId
                    Case LormeTia.Enums.eItemTypeId.PrepItem
                        Dim oItem As LormeTia.BarPrep
                        oItem = Await appContext.BarPrepItems.FirstOrDefaultAsync(Function(x) x.BarPrepId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.BarPrepId
                    Case LormeTia.Enums.eItemTypeId.RestaurantMenuItem
                        Dim oItem As LormeTia.RegularMenu
                        oItem = Await appContext.RegularMenuItems.FirstOrDefaultAsync(Function(x) x.RegularItemId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.RegularItemId
                    Case LormeTia.Enums.eItemTypeId.RestaurantModifier
                        Dim oItem As LormeTia._Optional
                        oItem = Await appContext.Optionals.FirstOrDefaultAsync(Function(x) x.OptionalId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.OptionalId
                    Case LormeTia.Enums.eItemTypeId.ModifierLevel
                        Dim oItem As LormeTia.OptionalLevel
                        oItem = Await appContext.OptionalLevels.FirstOrDefaultAsync(Function(x) x.OptionalLevelId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.OptionalLevelId
                    Case LormeTia.Enums.eItemTypeId.Category
                        Dim oItem As LormeTia.MenuCategory
                        oItem = Await appContext.MenuCategories.FirstOrDefaultAsync(Function(x) x.MenuCategoryId = itemId)
                        oItem.BitmapImage = bitMapImage
                        Await appContext.SaveChangesAsync
                        Return oItem.MenuCategoryId

                End Select
            End Using


        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveMenuItemBitmapImage", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Settings\ButtonSettings.vb", 163)
            ' In a function returning Integer, Nothing means 0, so callers see 0 on failure.
            Return Nothing
        End Try
    End Function

End Class
