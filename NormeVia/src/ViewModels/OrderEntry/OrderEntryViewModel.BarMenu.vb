' Handles the bar menu during order entry: pricing a bar item under a price rule, toggling a bar
' prep choice, listing bar recipes by category, and repeating a round of drinks. Adding a round
' first totals the recalled bar items' initial quantities times their price and checks that total
' against the tab limit. Only then does it add each item's initial quantity to its quantity and
' prep-print count, and recompute the order totals. The combo helpers match order item GUIDs
' across GuestCheckList, counting each GUID once per call.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel : Inherits BaseViewModel


    ''' <summary>
    ''' BooleanValue is True when the rule set the price. For a percentage rule with Price 25 on an
    ''' item priced 8, the result is 8 - 8*25*0.01 = 6. A SetPrice rule returns the rule's price
    ''' whatever the item costs. A missing item price counts as 0.
    ''' </summary>
    Private Function GetBarItemPriceFromPriceRule(item As BarMenu, priceRuleId As Integer, upchargeSelected As Boolean) As BooleanDoubleValuePair
        Try
            ' If no rule has this id, priceRule is Nothing and the next line throws, so the catch
            ' returns False with price 0.
            Dim priceRule As PriceRule = Dataservice.PriceRules.Where(Function(x) x.Id = priceRuleId).FirstOrDefault()
            'something like 10% off this item
            If upchargeSelected AndAlso priceRule.ExcludeUpcharges Then
                ' When an upcharge is chosen and the rule excludes upcharges, the item keeps its
                ' own price and the flag is False.
                Return New BooleanDoubleValuePair With {.BooleanValue = False, .DoubleValue = item.Price.GetValueOrDefault()}
            End If

            If priceRule.PriceMethod = eMenuPriceMethodId.SetPrice Then
                Return New BooleanDoubleValuePair With {.BooleanValue = True, .DoubleValue = priceRule.Price}
            Else
                Return New BooleanDoubleValuePair With {.BooleanValue = True, .DoubleValue = item.Price.GetValueOrDefault() - item.Price.GetValueOrDefault() * priceRule.Price * 0.01}
            End If
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New BooleanDoubleValuePair With {.BooleanValue = False, .DoubleValue = 0}
        End Try
    End Function
    ''' <summary>
    ''' Clears all six upcharge flags together.
    ''' </summary>
    Private Sub UpchargesReset()
        Try
            Upcharge1Selected = False
            Upcharge2Selected = False
            Upcharge3Selected = False
            Upcharge4Selected = False
            Upcharge5Selected = False
            Upcharge6Selected = False
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    Private Function BarMenuInUse() As Boolean
        Try
            ' True when at least one menu category is of the bar menu type.
            Return MenuCategories.Where(Function(x) x.MenuTypeId = LormeTia.Enums.MenuTypeId.BarMenu).Count() > 0
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    Private Sub AddBarPrep(barPrepId As Integer)
        Try
            For Each item In Me._BarPrepSelected
                ' Only the tapped prep can end up selected, and it flips state. Every other prep
                ' becomes unselected, so at most one stays selected. Tapping the one already
                ' selected leaves none selected.
                item.IsSelected = ((item.BarPrepId = barPrepId) And Not item.IsSelected)
                If item.IsSelected Then
                    item.dnButtonForeground = "White"
                    item.dnButtonBackground = "Red"
                Else
                    item.dnButtonBackground = item.OriginaldnButtonBackground
                    item.dnButtonForeground = item.OriginaldnButtonForeground
                End If
            Next
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub BarRecipeCategorySelected(barRecipeCategoryId As Integer)
        Try
            SelectedBarRecipeCategoryId = barRecipeCategoryId
            ' Builds a new list on each call, holding only this category's recipes, ordered by
            ' recipe name.
            SelectedBarRecipes = New List(Of BarRecipe)(Me.BarRecipes.Where(Function(x) x.BarRecipeCategoryId = barRecipeCategoryId).OrderBy(Function(x) x.BarRecipeName))
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub BarRecipeSelected(barRecipeId As Integer)
        Try
            ' If no recipe matches, SelectedBarRecipe is Nothing, but the panel flags below still
            ' switch.
            SelectedBarRecipe = Me.BarRecipes.Where(Function(x) x.BarRecipeId = barRecipeId).FirstOrDefault()
            Me.BarModifiersVisible = False
            Me.SelectedBarRecipeVisible = True
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub PrintSelectedBarRecipe()

    End Sub

    ''' <summary>
    ''' Uses the same filter as BarAddRound, so the limit check matches what the round will add. Two
    ''' recalled beers with InitialQty 2 at 5 each give 10.
    ''' </summary>
    Private Function AddRoundTotal() As Double
        Try
            Dim tmpTotal As Double = 0

            For Each GuestCheck In GuestCheckList
                For Each orderItem In GuestCheck.OrderItems
                    If (orderItem.ItemType = eItemTypeId.BarItem And orderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.RecallItem) Then
                        tmpTotal = tmpTotal + (orderItem.InitialQty * orderItem.PriceEach)
                    End If
                Next
            Next
            Return tmpTotal
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
    Private Sub BarAddRound()
        Try
            ' The limit check runs before any quantity changes, so a tab over its limit is left
            ' untouched.
            If BarTabIsOverLimitAddRound(AddRoundTotal()) Then
                Return
            End If
            For Each GuestCheck In GuestCheckList
                For Each orderItem In GuestCheck.OrderItems
                    If (orderItem.ItemType = eItemTypeId.BarItem And orderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.RecallItem) Then

                        ''This is the original qty sent for
                        ''total qty = original + addRound
                        ''addRound = total qty - original
                        orderItem.Qty += orderItem.InitialQty
                        ''We need to record this to track how many are printed
                        orderItem.AddRoundPrepPrintQty += orderItem.InitialQty

                    End If
                Next
            Next
            ' Totals are recalculated once, after every recalled bar item has been raised.
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Each GUID raises ComboQty by one on the first order item that matches it. A GUID listed
    ''' twice in currentGuids still counts only once, because tmpProcessed skips repeats.
    ''' </summary>
    Private Sub UpdateOrderItemComboQty(currentGuids As ObservableCollection(Of String))
        Try
            'the guids are unique but we need to know how many guids we processed so we can create the menu item with the correct qty.
            Dim tmpProcessed As New ObservableCollection(Of String)
            For Each GUID In currentGuids
                For Each item In GuestCheckList
                    For Each orderitem In item.OrderItems
                        If orderitem.OrderItemGuid = GUID And Not tmpProcessed.Contains(GUID) Then
                            orderitem.ComboQty += 1
                            'make sure we only process each one once per request
                            tmpProcessed.Add(GUID)
                        End If
                    Next
                Next
            Next
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for a GUID not in the list. For a listed GUID it returns True only when tmpQty
    ''' is 0, so a listed GUID with tmpQty 2 gives False.
    ''' </summary>
    Private Function TestCurrentGuid(currentGuids As ObservableCollection(Of String), currentGuid As String, tmpQty As Integer) As Boolean
        Try
            If currentGuids.Contains(currentGuid) Then
                Return tmpQty = 0
            End If
            Return True
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
