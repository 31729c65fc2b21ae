' These helpers work out whether a menu category applies today, load the visible categories for a
' drop-down list, and write raw bytes to a file. Failures are logged rather than thrown. The day
' check then returns True, the category load returns Nothing, and the file write does nothing
' more.
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.Entity
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic
Partial Public Class OrderEntry
    Public Shared Function MenuCategoryWeekdayConverter(menuCategory As MenuCategory) As Boolean
        Try
            ' Weekday with Sunday as the first day gives 1 for Sunday through 7 for Saturday, so a
            ' Wednesday gives 4 and reads Day4. An unset (null) day flag becomes False through
            ' GetValueOrDefault.
            Select Case Weekday(Now, FirstDayOfWeek.Sunday)
                Case 1
                    Return menuCategory.Day1.GetValueOrDefault
                Case 2
                    Return menuCategory.Day2.GetValueOrDefault
                Case 3
                    Return menuCategory.Day3.GetValueOrDefault
                Case 4
                    Return menuCategory.Day4.GetValueOrDefault
                Case 5
                    Return menuCategory.Day5.GetValueOrDefault
                Case 6
                    Return menuCategory.Day6.GetValueOrDefault
                Case 7
                    Return menuCategory.Day7.GetValueOrDefault
                ' Weekday only returns 1 to 7, so the category is shown here and on the error path
                ' below.
                Case Else
                    Return True
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(MenuCategoryWeekdayConverter))
            Return True
        End Try
    End Function

    Public Shared Async Function MenuCategoriesDropDown(isBarMenu As Boolean, isDefault As Boolean) As Task(Of IEnumerable(Of MenuCategory))
        Try
            ' The await sits inside the Using block, so the context is disposed only after the
            ' list has been fully loaded.
            Using db As New AppDBContext
                ' isDefault takes priority over isBarMenu and returns every category whose
                ' Visibility is not 1, of any menu type, sorted by name.
                If isDefault Then
                    Return Await db.MenuCategories.Where(Function(x) x.Visibility <> 1).OrderBy(Function(x) x.MenuCategoryName).ToListAsync
                Else
                    ' Bar menus keep only MenuTypeId 2 and all others keep MenuTypeId 1, so
                    ' categories with any other type id appear only in the default list.
                    If isBarMenu Then
                        Return Await db.MenuCategories.Where(Function(x) x.Visibility <> 1 AndAlso x.MenuTypeId = 2).OrderBy(Function(x) x.MenuCategoryName).ToListAsync
                    Else
                        Return Await db.MenuCategories.Where(Function(x) x.Visibility <> 1 AndAlso x.MenuTypeId = 1).OrderBy(Function(x) x.MenuCategoryName).ToListAsync
                    End If
                End If

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(MenuCategoriesDropDown))
            ' On failure callers get Nothing rather than an empty list, and they must check for
            ' it.
            Return Nothing
        End Try
    End Function

    Public Shared Sub SaveByteArrayToFileWithBinaryWriter(data As Byte(), filePath As String)
        Try

            ' Null data is skipped without logging, so no file is created or truncated.
            If data IsNot Nothing Then
                ' Create a BinaryWriter and write the byte array to the specified file path
                Using writer As New BinaryWriter(File.Create(filePath))
                    ' File.Create overwrites any existing file, and writing a byte array adds no
                    ' length prefix, so the file holds exactly the array contents.
                    writer.Write(data)
                End Using
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SaveByteArrayToFileWithBinaryWriter))
        End Try
    End Sub
End Class
