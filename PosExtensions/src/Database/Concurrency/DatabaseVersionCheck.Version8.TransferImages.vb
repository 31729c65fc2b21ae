' Moves button, web and logo images out of the shared Images and DnImagePaths tables and into
' columns on each menu category, regular item, option, option level, bar item, bar modifier and
' bar prep row, then empties both tables. TransferImages first adds any missing schema columns. It
' then loads every row of the six entity sets through one AppDBContext, copies bitmap bytes or
' vector path data by id according to dnImageType, and saves once. The login screen image and
' report logo are read out before the truncate and inserted again afterwards, so their new ids can
' be written back to the registry and settings.
Imports System.Data.Entity
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Every step runs in order inside one Try, so a failure at any point stops the remaining steps
    ''' and is only logged.
    ''' </summary>
    Private Async Function TransferImages() As Task

        Try

            ' This single context serves all the copy loops and the later re-inserts, and the
            ' Using block below disposes it.
            Dim Context As New AppDBContext

            ' Or, not OrElse, so both column checks are awaited. InsertEnterpriseFields runs only
            ' when neither column exists; for example, RowGuid present and IsSynced absent skips
            ' it.
            If Not (Await DatabaseHelpers.ColumnExists("Tickets", "RowGuid") Or Await DatabaseHelpers.ColumnExists("Tickets", "IsSynced")) Then

                Await InsertEnterpriseFields()

            End If

            ' Prep11 alone is tested as the sign that the prep printer 11 to 12 columns are
            ' already present.
            If Not Await DatabaseHelpers.ColumnExists("RegularMenu", "Prep11") Then

                Await AddPrepPrinters11To12()

            End If

            ' These two calls run with no existence check here, unlike the two steps above.
            Await AddBooleanField("RegularMenu", "TimeBased")
            Await AddIntegerField("RegularMenu", "TimeInterval")

            ' The schema steps above all finish before this context queries any table.
            Using Context
                Dim Images As DbSet(Of Image) = Context.Images
                Dim DnImagePaths = Context.DnImagePaths

                Dim MenuCategories = Context.MenuCategories
                Dim RegularMenuItems = Context.RegularMenuItems
                Dim BarMenuItems = Context.BarMenuItems
                Dim Optionals As DbSet(Of _Optional) = Context.Optionals
                Dim OptionalLevels As DbSet(Of OptionalLevel) = Context.OptionalLevels
                Dim BarOptionals As DbSet(Of BarOptional) = Context.BarModifiers
                Dim BarPrepItems = Context.BarPrepItems

                ' ToList loads all categories first, so the per-row FirstOrDefaultAsync lookups
                ' don't run while an enumeration of the same context is still open.
                For Each MenuCategory In MenuCategories.ToList
                    ' Ids of zero or less mean no image. A bitmap type whose id has no matching
                    ' Images row leaves BitmapImage as it was, with no error.
                    If (MenuCategory.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse MenuCategory.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso MenuCategory.ButtonImageId > 0 Then

                        ' One query per qualifying row, so N categories can cost up to N round
                        ' trips on top of the initial load.
                        Dim MenuImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = MenuCategory.ButtonImageId)

                        If MenuImage IsNot Nothing Then
                            MenuCategory.BitmapImage = MenuImage.Image1
                        End If

                    End If

                    ' Checked separately from the bitmap branch. Each dnImageType value matches at
                    ' most one branch, so a row gets either bitmap bytes or vector path data, not
                    ' both.
                    If (MenuCategory.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse MenuCategory.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso MenuCategory.dnImagePathId > 0 Then


                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = MenuCategory.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            MenuCategory.VectorImage = PathImage.ImagePathData
                        End If

                    End If
                Next

                ' Regular items follow the same bitmap and vector rules, plus a web image that the
                ' other entity sets don't have.
                For Each RegularMenu In RegularMenuItems.ToList

                    If (RegularMenu.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse RegularMenu.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso RegularMenu.ButtonImageId > 0 Then


                        Dim MenuImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = RegularMenu.ButtonImageId)

                        If MenuImage IsNot Nothing Then
                            RegularMenu.BitmapImage = MenuImage.Image1
                        End If

                    End If

                    If (RegularMenu.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse RegularMenu.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso RegularMenu.dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = RegularMenu.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            RegularMenu.VectorImage = PathImage.ImagePathData
                        End If
                    End If

                    ' Independent of dnImageType. A row with VectorImageNoText and WebImageId 7
                    ' gets both its vector path and the bytes of image 7.
                    If RegularMenu.WebImageId > 0 Then

                        Dim MenuImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = RegularMenu.WebImageId)

                        If MenuImage IsNot Nothing Then
                            RegularMenu.WebImage = MenuImage.Image1
                        End If

                    End If

                Next

                ' Optionals, option levels, bar items, bar modifiers and bar prep items below
                ' repeat the category pattern exactly, with lookups by ButtonImageId and
                ' dnImagePathId.
                For Each [Option] In Optionals.ToList

                    If ([Option].dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse [Option].dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso [Option].ButtonImageId > 0 Then

                        Dim OptionImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = [Option].ButtonImageId)

                        If OptionImage IsNot Nothing Then
                            [Option].BitmapImage = OptionImage.Image1
                        End If

                    End If

                    If ([Option].dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse [Option].dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso [Option].dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = [Option].dnImagePathId)
                        If PathImage IsNot Nothing Then
                            [Option].VectorImage = PathImage.ImagePathData
                        End If
                    End If
                Next

                For Each OptionLevel In OptionalLevels.ToList

                    If (OptionLevel.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse OptionLevel.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso OptionLevel.ButtonImageId > 0 Then


                        Dim LevelImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = OptionLevel.ButtonImageId)

                        If LevelImage IsNot Nothing Then
                            OptionLevel.BitmapImage = LevelImage.Image1
                        End If
                    End If

                    If (OptionLevel.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse OptionLevel.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso OptionLevel.dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = OptionLevel.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            OptionLevel.VectorImage = PathImage.ImagePathData
                        End If
                    End If
                Next

                For Each BarImage In BarMenuItems.ToList

                    If (BarImage.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse BarImage.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso BarImage.ButtonImageId > 0 Then

                        Dim MenuImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = BarImage.ButtonImageId)
                        If MenuImage IsNot Nothing Then
                            BarImage.BitmapImage = MenuImage.Image1
                        End If

                    End If

                    If (BarImage.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse BarImage.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso BarImage.dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = BarImage.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            BarImage.VectorImage = PathImage.ImagePathData
                        End If
                    End If
                Next

                For Each BarOption In BarOptionals.ToList

                    If (BarOption.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse BarOption.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso BarOption.ButtonImageId > 0 Then

                        Dim BarModifierImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = BarOption.ButtonImageId)
                        If BarModifierImage IsNot Nothing Then
                            BarOption.BitmapImage = BarModifierImage.Image1
                        End If

                    End If

                    If (BarOption.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse BarOption.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso BarOption.dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = BarOption.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            BarOption.VectorImage = PathImage.ImagePathData
                        End If
                    End If
                Next

                For Each BarPrep In BarPrepItems.ToList

                    If (BarPrep.dnImageType = Enums.ButtonImageType.BitmapImageAndText OrElse BarPrep.dnImageType = Enums.ButtonImageType.BitmapImageNoText) AndAlso BarPrep.ButtonImageId > 0 Then

                        Dim BarPrepImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = BarPrep.ButtonImageId)
                        If BarPrepImage IsNot Nothing Then
                            BarPrep.BitmapImage = BarPrepImage.Image1
                        End If

                    End If

                    If (BarPrep.dnImageType = Enums.ButtonImageType.VectorImageAndText OrElse BarPrep.dnImageType = Enums.ButtonImageType.VectorImageNoText) AndAlso BarPrep.dnImagePathId > 0 Then

                        Dim PathImage = Await DnImagePaths.FirstOrDefaultAsync(Function(x) x.dnImagePathId = BarPrep.dnImagePathId)
                        If PathImage IsNot Nothing Then
                            BarPrep.VectorImage = PathImage.ImagePathData
                        End If
                    End If
                Next

                ' All copied values are committed in one save before anything is deleted. If this
                ' throws, the catch skips the truncates and the source tables stay intact.
                Await Context.SaveChangesAsync

                ' The registry value is text of unknown form, so the IsNumeric test below guards
                ' the CDbl conversion against empty or non-numeric values.
                Dim OldLoginScreenImageId = RegistryHelpers.RegRead("UserInterface", "LoginScreenImageId")

                Dim HaveOldLoginImage As Boolean = False

                Dim OldLoginScreenImage As Byte()

                ' Only a positive numeric id that still matches an Images row sets
                ' HaveOldLoginImage, so the bytes are kept in memory across the truncate.
                If Microsoft.VisualBasic.Information.IsNumeric(OldLoginScreenImageId) AndAlso CDbl(OldLoginScreenImageId) > 0 Then

                    Dim OldImage = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = CDbl(OldLoginScreenImageId))

                    If OldImage IsNot Nothing Then

                        HaveOldLoginImage = True
                        OldLoginScreenImage = OldImage.Image1

                    End If

                End If

                ' GetNumeric is asked for a default of 0, which fails the positive-id test below
                ' and leaves HaveOldReportLogo False.
                Dim OldReportLogoImageId As String = CStr(Await MiscUtilities.GetNumeric("ReportLogoImageId", 0))

                Dim HaveOldReportLogo As Boolean = False

                Dim OldReportLogoImage As Byte()

                If CDbl(OldReportLogoImageId) > 0 Then

                    Dim OldLogo = Await Images.FirstOrDefaultAsync(Function(x) x.ImageId = CDbl(OldReportLogoImageId))

                    If OldLogo IsNot Nothing Then

                        HaveOldReportLogo = True
                        OldReportLogoImage = OldLogo.Image1

                    End If

                End If

                ' Both tables are emptied by direct SQL through mAdo rather than through the
                ' context. The saved values above are therefore the only remaining copy of each
                ' image.
                Await mAdo.SqlExecuteAsync("Truncate Table Images")

                Await mAdo.SqlExecuteAsync("Truncate Table DnImagePaths")

                ' Both the flag and non-null bytes are required, because an Images row can exist
                ' with Image1 set to Nothing.
                If HaveOldLoginImage AndAlso OldLoginScreenImage IsNot Nothing Then

                    Dim NewLoginScreenImage = New Image With {.ImageName = "Login Screen Image", .Image1 = OldLoginScreenImage}

                    Context.Images.Add(NewLoginScreenImage)

                    ' The save must come before the registry write, since the new ImageId is only
                    ' filled in once the insert is committed.
                    Await Context.SaveChangesAsync

                    ' The registry now points at the re-inserted row, because the old id no longer
                    ' exists after the truncate.
                    RegistryHelpers.RegWrite("UserInterface", "LoginScreenImageId", CStr(NewLoginScreenImage.ImageId))

                End If


                ' The report logo gets the same re-insert treatment as the login image, with its
                ' id stored through SaveNumeric instead of the registry.
                If HaveOldReportLogo AndAlso OldReportLogoImage IsNot Nothing Then

                    Dim NewReportLogo = New Image With {.ImageName = "Report Logo", .Image1 = OldReportLogoImage}

                    Context.Images.Add(NewReportLogo)

                    ' As with the login image, this save supplies the generated ImageId that is
                    ' then stored as ReportLogoImageId.
                    Await Context.SaveChangesAsync

                    Await DatabaseRoutines.SaveNumeric("ReportLogoImageId", NewReportLogo.ImageId)

                End If

            End Using

        Catch ex As Exception
            ' The exception is logged and not rethrown, so awaiting callers see normal completion.
            ' Steps already done, such as the committed copies or a finished truncate, are not
            ' undone.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
