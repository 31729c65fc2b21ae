' Shrinks stored menu images to a target width and reports their sizes, reading the image bytes
' from SQL Server through either raw ADO.NET queries or an Entity Framework context. Each Resize
' method loads every row whose image column is non-null and wraps the bytes in a fresh
' MemoryStream via ToStream. It asks GetScaleFactor whether the image is wider than the target,
' and only then swaps in GenerateThumbnail's output, saving everything in one SaveChangesAsync.
' ImageSizeList instead walks a SqlDataReader and formats a width, height and byte-count line per
' item. Failures are logged through ErrorLog and turned into Nothing, which callers see as null or
' zero.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports System.IO
Imports System.Windows
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.Entity
Imports LormeTia


Namespace Utilities
Public Class ImageResize

    ''' <summary>
    ''' Default target width in pixels for every Resize method's optional parameter; images at or
    ''' below this width are left untouched.
    ''' </summary>
    Const ThumbnailTargetWidth As Integer = 200
    ''' <summary>
    ''' Gives every consumer its own stream starting at position zero, so reading the image for a
    ''' dimension does not move the stream used for the thumbnail. A Nothing array makes the
    ''' MemoryStream constructor throw, which is logged and yields Nothing.
    ''' </summary>
    Private Shared Function ToStream(bytes() As Byte) As Stream

        Try
            Return New MemoryStream(bytes) With {.Position = 0}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Scales both dimensions by the same factor so the aspect ratio is kept, then redraws onto a
    ''' new bitmap with bicubic interpolation. For example, an 800x600 image at 0.25 becomes
    ''' 200x150; CInt rounds to the nearest integer, so 333 at 0.6 (199.8) becomes 200. Returns
    ''' Nothing on any failure, such as unreadable image data, and the callers then keep the
    ''' original bytes.
    ''' </summary>
    Private Shared Function GenerateThumbnail(scaleFactor As Double, source As Stream) As Byte()

        Dim thumb() As Byte

        Try

            Using sourceImage = System.Drawing.Image.FromStream(source)

                Dim newWidth = CInt(sourceImage.Width * scaleFactor)
                Dim newHeight = CInt(sourceImage.Height * scaleFactor)

                Using thumbnail As New Bitmap(newWidth, newHeight)
                    Using graphic = Graphics.FromImage(thumbnail)

                        graphic.CompositingQuality = CompositingQuality.HighQuality
                        graphic.SmoothingMode = SmoothingMode.HighQuality
                        graphic.InterpolationMode = InterpolationMode.HighQualityBicubic

                        Dim destRect As New Rectangle(0, 0, newWidth, newHeight)
                        graphic.DrawImage(sourceImage, destRect)
                        Dim conv As New System.Drawing.ImageConverter
                        ' The conversion must run here, while the bitmap is still alive inside the
                        ' Using blocks; once they end, the bitmap is disposed.
                        thumb = conv.ConvertTo(thumbnail, GetType(Byte()))
                    End Using
                End Using
            End Using
            Return thumb
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns target/current when the image is wider than the target, e.g. 800 and 200 give 0.25.
    ''' Otherwise it returns 0, which callers read as no resize needed. VB's / operator is
    ''' floating-point, so the integer arguments are not truncated.
    ''' </summary>
    Private Shared Function GetScaleFactor(currentWidth As Integer, targetWidth As Integer) As Double

        Try

            Return If(currentWidth > targetWidth, targetWidth / currentWidth, 0)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Private Shared Function GetWidth(stream As Stream) As Integer

    End Function

    Private Shared Function GetHeight(stream As Stream) As Integer

    End Function

    ''' <summary>
    ''' Builds one display entry per stored image of the chosen kind, ordered by item name. Codes 1,
    ''' 2, 3 and 22 select the BitmapImage column of RegularMenu, Optionals, BarMenu and
    ''' MenuCategories, and 44 selects the WebImage column of RegularMenu. Any other code leaves the
    ''' query text empty, so executing it throws and the method logs and returns Nothing.
    ''' </summary>
    Public Shared Async Function ImageSizeList(imageType As Integer) As Task(Of IEnumerable(Of DescriptionStringValuePair))
        Try

            Dim sqlQuery As String = ""
            Dim sqlDr As SqlDataReader
            Dim outList As New List(Of DescriptionStringValuePair)
            Select Case imageType
                Case 1
                    sqlQuery = "Select ItemName, DataLength(BitmapImage) As ImageSize, BitmapImage As Image From RegularMenu Where BitmapImage Is Not Null Order By ItemName"
                Case 2
                    sqlQuery = "Select OptionalName As ItemName, DataLength(BitmapImage) As ImageSize, BitmapImage As Image From Optionals Where BitmapImage Is Not Null Order By OptionalName"
                Case 3
                    sqlQuery = "Select BarMenuItem As ItemName, DataLength(BitmapImage) As ImageSize, BitmapImage As Image From BarMenu Where BitmapImage Is Not Null Order By BarMenuItem"
                Case 22
                    sqlQuery = "Select MenuCategoryName As ItemName, DataLength(BitmapImage) As ImageSize, BitmapImage As Image From MenuCategories Where BitmapImage Is Not Null Order By MenuCategoryName"
                Case 44
                    sqlQuery = "Select ItemName, DataLength(WebImage) As ImageSize, WebImage As Image From RegularMenu Where WebImage Is Not Null Order By ItemName"

            End Select

            Using connection = New SqlConnection(ConnectionString.ConnString(False))

                connection.Open()

                Using command = New SqlCommand(sqlQuery, connection)

                    sqlDr = Await command.ExecuteReaderAsync
                    Using sqlDr

                        Do While Await sqlDr.ReadAsync

                            Dim x As DescriptionStringValuePair = New DescriptionStringValuePair
                            x.Description = sqlDr("ItemName")
                            Dim imageBytes As Byte() = sqlDr("Image")
                            ' Value reads like "W=<width>px   H=<height>   (<size> bytes)". The
                            ' byte count comes from SQL DataLength on the column, and each
                            ' dimension reads its own stream built by ToStream.
                            x.Value = "W=" & GetWidth(ToStream(imageBytes)) & "px" & "   " & "H=" & GetHeight(ToStream(imageBytes)) & "   " & "(" & sqlDr("ImageSize") & " bytes)"
                            outList.Add(x)

                        Loop
                        command.Dispose()
                        sqlDr.Close()

                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using

            Return outList

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Loads every category that has a bitmap into the tracked context and replaces only the images
    ''' wider than targetWidth. Because all rows are held in memory at once, the work grows with the
    ''' number of images. Any exception is logged and the caller receives 0, the same as when
    ''' nothing was saved.
    ''' </summary>
    Public Shared Async Function ResizeMenuCategories(Optional targetWidth As Integer = ThumbnailTargetWidth) As Task(Of Integer)

        Try
            Dim conv As New System.Drawing.ImageConverter
            Using appDbContext As New AppDBContext

                Dim outList As List(Of MenuCategory) = Await appDbContext.MenuCategories.Where(Function(x) x.BitmapImage IsNot Nothing).ToListAsync

                Dim scaleFactor As Double

                For Each dbItem In outList

                    scaleFactor = GetScaleFactor(GetWidth(ToStream(dbItem.BitmapImage)), targetWidth)
                    If scaleFactor > 0 Then
                        ' When GenerateThumbnail returns Nothing, the original bytes are assigned
                        ' back, so a failed resize does not clear the column.
                        dbItem.BitmapImage = If(GenerateThumbnail(scaleFactor, ToStream(dbItem.BitmapImage)), dbItem.BitmapImage)
                    End If

                Next

                ' Change tracking marks only entities whose image was replaced, so the returned
                ' count covers resized rows and not every row loaded.
                Dim retVal As Integer = Await appDbContext.SaveChangesAsync

                Return retVal

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same flow as ResizeMenuCategories, applied to the BitmapImage column of regular menu items.
    ''' </summary>
    Public Shared Async Function ResizeRegularMenu(Optional targetWidth As Integer = ThumbnailTargetWidth) As Task(Of Integer)

        Try
            Dim conv As New System.Drawing.ImageConverter
            Using appDbContext As New AppDBContext

                Dim outList As List(Of RegularMenu) = Await appDbContext.RegularMenuItems.Where(Function(x) x.BitmapImage IsNot Nothing).ToListAsync
                Dim scaleFactor As Double

                For Each dbItem In outList
                    scaleFactor = GetScaleFactor(GetWidth(ToStream(dbItem.BitmapImage)), targetWidth)
                    If scaleFactor > 0 Then
                        dbItem.BitmapImage = If(GenerateThumbnail(scaleFactor, ToStream(dbItem.BitmapImage)), dbItem.BitmapImage)
                    End If

                Next

                Dim retVal As Integer = Await appDbContext.SaveChangesAsync

                Return retVal

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Same flow as ResizeMenuCategories, applied to the BitmapImage column of the Optionals set.
    ''' </summary>
    Public Shared Async Function ResizeRegularMenuModifiers(Optional targetWidth As Integer = ThumbnailTargetWidth) As Task(Of Integer)


        Try
            Dim conv As New System.Drawing.ImageConverter
            Using appDbContext As New AppDBContext

                Dim outList As List(Of _Optional) = Await appDbContext.Optionals.Where(Function(x) x.BitmapImage IsNot Nothing).ToListAsync

                Dim scaleFactor As Double

                For Each dbItem In outList

                    scaleFactor = GetScaleFactor(GetWidth(ToStream(dbItem.BitmapImage)), targetWidth)
                    If scaleFactor > 0 Then
                        dbItem.BitmapImage = If(GenerateThumbnail(scaleFactor, ToStream(dbItem.BitmapImage)), dbItem.BitmapImage)
                    End If

                Next

                Dim retVal As Integer = Await appDbContext.SaveChangesAsync

                Return retVal

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Same flow as ResizeMenuCategories, applied to the BitmapImage column of bar menu items.
    ''' </summary>
    Public Shared Async Function ResizeBarMenu(Optional targetWidth As Integer = ThumbnailTargetWidth) As Task(Of Integer)

        Try
            Dim conv As New System.Drawing.ImageConverter
            Using appDbContext As New AppDBContext

                Dim outList As List(Of BarMenu) = Await appDbContext.BarMenuItems.Where(Function(x) x.BitmapImage IsNot Nothing).ToListAsync

                Dim scaleFactor As Double

                For Each dbItem In outList

                    scaleFactor = GetScaleFactor(GetWidth(ToStream(dbItem.BitmapImage)), targetWidth)
                    If scaleFactor > 0 Then
                        dbItem.BitmapImage = If(GenerateThumbnail(scaleFactor, ToStream(dbItem.BitmapImage)), dbItem.BitmapImage)
                    End If

                Next

                Dim retVal As Integer = Await appDbContext.SaveChangesAsync

                Return retVal

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same flow, but it reads and rewrites WebImage rather than BitmapImage on regular menu items,
    ''' so each of the two image columns of a row is resized on its own call.
    ''' </summary>
    Public Shared Async Function ResizeWebImages(Optional targetWidth As Integer = ThumbnailTargetWidth) As Task(Of Integer)

        Try
            Dim conv As New System.Drawing.ImageConverter
            Using appDbContext As New AppDBContext

                Dim outList As List(Of RegularMenu) = Await appDbContext.RegularMenuItems.Where(Function(x) x.WebImage IsNot Nothing).ToListAsync

                Dim scaleFactor As Double

                For Each dbItem In outList
                    scaleFactor = GetScaleFactor(GetWidth(ToStream(dbItem.WebImage)), targetWidth)
                    If scaleFactor > 0 Then
                        dbItem.WebImage = If(GenerateThumbnail(scaleFactor, ToStream(dbItem.WebImage)), dbItem.WebImage)
                    End If

                Next

                Dim retVal As Integer = Await appDbContext.SaveChangesAsync

                Return retVal

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
End Class
End Namespace
