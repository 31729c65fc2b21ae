Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' The modifier groups of the item just added, as the modifier screen's checks read them
        ''' (RegularMenuItemModifierGroupsSelected): each group with its modifiers, whether the item
        ''' must have one of them, whether one excludes the others, its prefix, how many come
        ''' included and how many may be taken.
        ''' </summary>
        Private Function ModifierGroupsOfItem(groups As IEnumerable(Of OptionalGroup)) As List(Of ModifierGroupsSelected)
            Dim selected As New List(Of ModifierGroupsSelected)
            Try
                For Each group In groups
                    selected.Add(New ModifierGroupsSelected With {
                        .OptionalGroupId = group.OptionalGroupId,
                        .OptionalGroupName = group.OptionalGroupDescription,
                        .Modifiers = modifiers.Where(Function(m) m.OptionalGroupId = group.OptionalGroupId).ToList,
                        .IngredientsPrefix = If(group.IngredientsPrefix, ""),
                        .IngredientsIncluded = group.IngredientsIncluded.GetValueOrDefault,
                        .Mandatory = group.Mandatory.GetValueOrDefault,
                        .Exclusive = group.Exclusive.GetValueOrDefault,
                        .Rows = group.Rows.GetValueOrDefault,
                        .Columns = group.Columns.GetValueOrDefault,
                        .MaximumAllowed = group.MaximumAllowed.GetValueOrDefault})
                Next
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(ModifierGroupsOfItem))
            End Try
            Return selected
        End Function

        ''' <summary>
        ''' A drink button of the bar menu: the drink goes onto the guest check and is selected,
        ''' and when bar modifiers apply to its category they open with the bar preps, so the
        ''' modifiers and prep pressed next go onto it.
        ''' </summary>
        Private Async Function BarItemClicked(barItemId As Object) As Task
            Try
                Await GetBarModifiers(CInt(barItemId), True)
                If BarModifiersSelected Is Nothing OrElse BarModifiersSelected.IsEmpty Then Return
                BarPrepSelected = New System.Collections.Concurrent.ConcurrentQueue(Of BarPrep)(If(barPrepItems, New List(Of BarPrep)))
                BarModifierZoomHeaderText = SelectedOrderItem.ItemName
                ShowSelectedItemModifiers()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(BarItemClicked))
            End Try
        End Function

        ''' <summary>
        ''' A menu item button: an item sold by weight opens the scale, whose weight then adds it
        ''' (AddBulkItem); any other item goes onto the guest check. A tap that comes while an add
        ''' is still running is dropped.
        ''' </summary>
        Private Async Function RegularItemClicked(regularItemId As Object) As Task
            Try
                If AddRegularMenuItemInProgress Then Return
                Dim item = RegularMenuItems.FirstOrDefault(Function(x) x.RegularItemId = CInt(regularItemId))
                If item IsNot Nothing AndAlso item.PriceByWeight.GetValueOrDefault Then
                    BulkItemSelected = item
                    IsWeightChange = False
                    ManualWeight = ""
                    WeightMode = eWeightMode._manualWeight
                    ScaleNumberPadVisible = True
                    ScaleVisible = True
                    CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPushMessage With {.PageType = StandardMessages.XamarinPageType.Scale})
                Else
                    Await AddRegularMenuItemAsync(CInt(regularItemId), False, False)
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(RegularItemClicked))
            End Try
        End Function

    End Class
End Namespace
