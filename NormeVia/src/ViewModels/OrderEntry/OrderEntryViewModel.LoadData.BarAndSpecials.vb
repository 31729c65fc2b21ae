' Loads the bar menu, bar modifiers, bar prep options and the bar and regular menu specials
' through HttpClient into the view model's lists, fixing up display fields along the way. Each
' loader fills a new list only after every fetched row is processed, and on any exception it logs
' the error and keeps the list it had before. GetBarMenu reads MenuCategories and the retail and
' stock-display flags, so those must be loaded before it runs.
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


    Private Async Function GetBarMenu() As Task
        Try
            Dim barMenu = Await HttpClient.GetBarMenu(StartupParameters.IsAndroidDevice)
            For Each barMenuItem In barMenu
                barMenuItem.ItemName = barMenuItem.BarMenuItem 'to help differentiate menus
                ' Only the hour, minute and second of TimeOn are kept, so a TimeOn of 14:30:00 on
                ' any date gives a span of 14:30:00.
                barMenuItem.TimeSpanOn = New TimeSpan(Hour(barMenuItem.TimeOn), Minute(barMenuItem.TimeOn), Second(barMenuItem.TimeOn))
                barMenuItem.TimeSpanOff = New TimeSpan(Hour(barMenuItem.TimeOff), Minute(barMenuItem.TimeOff), Second(barMenuItem.TimeOff))
                ' The original colours are stored before the foreground fallback below, so they
                ' keep the server's value even when it is not a valid colour.
                barMenuItem.OriginaldnButtonBackground = barMenuItem.dnButtonBackground
                barMenuItem.OriginaldnButtonForeground = barMenuItem.dnButtonForeground
                ' When several categories share the id, the last match's tax rate wins; with no
                ' match, TaxRateID keeps its fetched value.
                For Each MenuCategory In MenuCategories
                    If MenuCategory.MenuCategoryId = barMenuItem.MenuCategoryId Then
                        barMenuItem.TaxRateID = MenuCategory.TaxRateId
                    End If
                Next
                If Not MiscUtilities.IsColorNotAsync(barMenuItem.dnButtonForeground) Then barMenuItem.dnButtonForeground = "White"
                ' True only when a category with this id has TakeoutNonTaxable set to True; the
                ' value of the first such category is used.
                barMenuItem.IsTakeOutNonTaxable = MenuCategories.Where(Function(x) x.MenuCategoryId = barMenuItem.MenuCategoryId AndAlso x.TakeoutNonTaxable).Count > 0 AndAlso MenuCategories.Where(Function(x) x.MenuCategoryId = barMenuItem.MenuCategoryId AndAlso x.TakeoutNonTaxable).Select(Function(x) x.TakeoutNonTaxable.Value).DefaultIfEmpty(False).FirstOrDefault
                ' And binds tighter than Or, so recipes load for retail items when retail
                ' inventory is verified, or for every item when stock quantities are shown. This
                ' makes one request per qualifying item.
                If (verifyRetailInventory AndAlso MenuCategoryIsRetail(barMenuItem.MenuCategoryId) Or displayQuantityInStockOnMenuItemButtons) Then
                    Dim thisbarmenu = barMenuItem
                    thisbarmenu.Recipe = New List(Of InventoryItemAssignment)(Await HttpClient.ItemRecipe(barMenuItem.BarItemId, 3))
                End If

            Next
            ' The whole fetched sequence replaces barMenuItems at once.
            barMenuItems = New List(Of BarMenu)(barMenu)
            barMenu = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetBarModifiers() As Task
        Try
            Dim barModifierView = Await HttpClient.GetBarModifiers()
            For Each ModifierView In barModifierView
                'to help differentiate modifiers on the screen
                ModifierView.ItemName = ModifierView.BarOptionalName
                ' Modifiers fall back to a DarkSlateGray background as well as a White foreground,
                ' and keep no original colours.
                If Not MiscUtilities.IsColorNotAsync(ModifierView.dnButtonForeground) Then ModifierView.dnButtonForeground = "White"
                If Not MiscUtilities.IsColorNotAsync(ModifierView.dnButtonBackground) Then ModifierView.dnButtonBackground = "DarkSlateGray"
                ModifierView = Nothing
            Next
            barModifiers = New List(Of BarOptional)(barModifierView)
            barModifierView = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetBarPrep() As Task
        Try
            ' The setting is sent to the server, which decides the order of the prep rows.
            Dim OrderBarMenuItemsAlphabetically = Await GetBooleanSetting("OrderBarMenuItemsAlphabetically")

            Dim barPrep = Await HttpClient.GetBarPrep(OrderBarMenuItemsAlphabetically)
            For Each PrepItem In barPrep
                'to help differentiate prep options on the screen
                PrepItem.BarPrepName = PrepItem.BarPrepName
                ' Saved before the foreground fallback, as for bar menu items.
                PrepItem.OriginaldnButtonBackground = PrepItem.dnButtonBackground
                PrepItem.OriginaldnButtonForeground = PrepItem.dnButtonForeground
                If Not MiscUtilities.IsColorNotAsync(PrepItem.dnButtonForeground) Then PrepItem.dnButtonForeground = "White"
            Next
            barPrepItems = New List(Of BarPrep)(barPrep)
            barPrep = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Public Async Function GetBarMenuSpecials() As Task
        Try
            Dim barMenuSpecialRows = Await HttpClient.GetBarMenuSpecials()
            ' Specials are copied unchanged, with no colour or category fix-up.
            barMenuSpecials = New List(Of LormeTia.BarMenuSpecial)(barMenuSpecialRows)
            barMenuSpecialRows = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function
    Public Async Function GetRegularMenuSpecials() As Task
        Try
            Dim regularMenuSpecialRows = Await HttpClient.GetRegularMenuSpecials()
            ' Follows the bar specials pattern for regular menu specials.
            regularMenuSpecials = New List(Of LormeTia.RegularMenuSpecial)(regularMenuSpecialRows)
            regularMenuSpecialRows = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
