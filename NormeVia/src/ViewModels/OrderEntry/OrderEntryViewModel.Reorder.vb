' Holds order-entry steps that re-add a selected order item and load menu data.
' ReorderSelectedItemDD treats DD items as done and re-adds RP items through
' AddRegularMenuItemAsync; it returns False only when an exception is logged.
' GetRegularMenuSelected filters RegularMenuItems to the selected category, weekday and time
' window, and can refresh counters first. It then fills each item's remaining quantity and price
' text and publishes the result as a new queue. The two modifier loaders replace their lists from
' HttpClient and keep the old lists if the call throws.
Imports LormeTia.Enums
Imports LormeTia
Imports System.Collections.Concurrent
Imports PosExtensions.Utilities.MiscUtilities
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel
    Private Async Function ReorderSelectedItemDD() As Task(Of Boolean)
        Try
            ' DD items need no re-add and count as success.
            If SelectedOrderItem.ItemType = eItemTypeId.DD Then Return True
            If ((SelectedOrderItem.ItemType = eItemTypeId.RP)) Then
                If Await AddRegularMenuItemAsync(SelectedOrderItem.ItemId.GetValueOrDefault(), False, True) Then
                    For Each modifier In SelectedOrderItem.Modifiers
                    Next

                End If
            End If
            Return True
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function GetRegularMenuSelected() As Task
        Try
            ' A limit of zero means no practical cap: 0 gives 10000, while 24 gives 24.
            Dim menuItemButtonsToLoan = If(menuItemButtonsLimit = 0, 10000, menuItemButtonsLimit)

            ' The time-range check runs before Take, so the cap counts only in-range items.
            Dim regularMenuItemsSelectedToLoad = RegularMenuItems.Where(Function(x) x.MenuCategoryId = SelectedMenuCategoryId AndAlso RegularMenuWeekdayConverter(x) AndAlso IsInTimeRange(x.TimeSpanOn, x.TimeSpanOff)).Take(menuItemButtonsToLoan)
            Dim finalListOfMenuItems = New List(Of RegularMenu)
            If MenuItemCountersEnabled Then
                ' Counters are refreshed before the loop so each item reads current quantities.
                Await GetMenuItemCounters()
            End If
            For Each menuItem As RegularMenu In regularMenuItemsSelectedToLoad

                ' -1 marks an item that has no counter.
                menuItem.RemainingQuantity = -1
                If MenuItemCounters.Count > 0 Then
                    ' DefaultIfEmpty(-1) makes an item with no matching counter keep -1 rather
                    ' than the integer default of 0.
                    Dim foundMenuCounter = (From mx In MenuItemCounters Where mx.ItemId = menuItem.RegularItemId Select mx.CurrentQuantity).DefaultIfEmpty(-1)
                    menuItem.RemainingQuantity = foundMenuCounter.FirstOrDefault
                End If

                If DisplayPriceOnMenuItemButtons Then
                    ' The shown price comes from SpecialPriceRegularMenuItem, formatted as
                    ' currency for the current culture.
                    menuItem.PriceDisplay = Microsoft.VisualBasic.Strings.FormatCurrency(SpecialPriceRegularMenuItem(menuItem))
                Else
                    menuItem.PriceDisplay = ""
                End If

                ' Repeats the query's time and weekday tests, and And evaluates both sides even
                ' when the first is False.
                If Not (IsInTimeRange(menuItem.TimeSpanOn, menuItem.TimeSpanOff) And RegularMenuWeekdayConverter(menuItem)) Then
                    Continue For
                Else
                    finalListOfMenuItems.Add(menuItem)
                End If
            Next
            ' A new queue replaces the property, so readers see the whole filtered set at once.
            RegularMenuSelected = New ConcurrentQueue(Of RegularMenu)(finalListOfMenuItems)

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function GetModifierGroups() As Task
        Try
            Dim loadedModifierGroups As IEnumerable(Of OptionalGroup) = Await HttpClient.ModifierGroups
            ' The awaited result is copied into a new list that replaces the field.
            Me.modifierGroups = New List(Of OptionalGroup)(loadedModifierGroups)
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function GetModifierMap() As Task
        Try
            Dim loadedModifierMap As IEnumerable(Of MenuOptionalAssignment) = Await HttpClient.GetModifierMap
            Me.modifierMap = New List(Of MenuOptionalAssignment)(loadedModifierMap)
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
