' Loads bar recipe categories, bar recipes, combos and menu categories from HttpClient into the
' view model's lists, adjusting each item before it is stored. Each loader catches and logs its
' own exception. Only GetCombos replaces its list with an empty one on failure; the others keep
' their earlier value. Menu category loading also sets menuCategoryTimersInUse when any category
' is limited by time of day or weekday.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Async Function GetBarRecipeCategories() As Task
        Try
            BarRecipeCategories = New List(Of BarRecipeCategory)(Await HttpClient.GetBarRecipeCategories())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function GetBarRecipies() As Task
        Try
            BarRecipes = New List(Of BarRecipe)(Await HttpClient.GetBarRecipies())
            For Each b In BarRecipes
                ' A recipe with no ImageId is looked up with the default value of its type.
                b.DrinkGlass = PosExtensions.OrderEntry.DrinkGlassInfoFromID(b.ImageId.GetValueOrDefault())
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function GetCombos() As Task
        Try
            Dim s = Await HttpClient.GetCombos()
            combos = New List(Of Combo)(s)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            combos = New List(Of Combo)
        End Try
    End Function

    Private Async Function GetMenuCategories() As Task
        Try
            Dim items = New List(Of MenuCategory)(Await HttpClient.MenuCategories(False, StartupParameters.IsAndroidDevice()))



            For Each menuCat In items
                menuCat.ItemName = menuCat.MenuCategoryName
                ' Only the time of day is kept: a TimeOn of 14:05:30 on any date gives a TimeSpan
                ' of 14:05:30, and a missing TimeOn gives zero.
                menuCat.TimeSpanOn = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(menuCat.TimeOn.GetValueOrDefault()), Microsoft.VisualBasic.DateAndTime.Minute(menuCat.TimeOn.GetValueOrDefault()), Microsoft.VisualBasic.DateAndTime.Second(menuCat.TimeOn.GetValueOrDefault()))
                menuCat.TimeSpanOff = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(menuCat.TimeOff.GetValueOrDefault()), Microsoft.VisualBasic.DateAndTime.Minute(menuCat.TimeOff.GetValueOrDefault()), Microsoft.VisualBasic.DateAndTime.Second(menuCat.TimeOff.GetValueOrDefault()))
                If Not MiscUtilities.IsColorNotAsync(menuCat.dnButtonBackground) Then
                    menuCat.dnButtonBackground = "DarkSlateGray"
                End If
                If Not MiscUtilities.IsColorNotAsync(menuCat.dnButtonForeground) Then
                    menuCat.dnButtonForeground = "White"
                End If
                ' These are saved after the colour fallback, so the originals hold either the
                ' stored colour or the fallback colour.
                menuCat.OriginaldnButtonBackground = menuCat.dnButtonBackground
                menuCat.OriginaldnButtonForeground = menuCat.dnButtonForeground
            Next
            For Each mn In items
                ' A category counts as timed when its on and off times differ, or when they match
                ' but any weekday is switched off. This loop only ever sets the flag, never clears
                ' it.
                If mn.TimeOn.GetValueOrDefault() <> mn.TimeOff.GetValueOrDefault() Then

                    menuCategoryTimersInUse = True
                    Exit For
                Else
                    If Not mn.Day1 OrElse Not mn.Day2 OrElse Not mn.Day3 OrElse Not mn.Day4 OrElse Not mn.Day5 OrElse Not mn.Day6 OrElse Not mn.Day7 Then
                        menuCategoryTimersInUse = True
                        Exit For
                    End If
                End If
            Next
            ' The list is assigned last, so MenuCategories never holds items whose times and
            ' colours are not yet set.
            MenuCategories = New List(Of MenuCategory)(items)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function


End Class

End Namespace
