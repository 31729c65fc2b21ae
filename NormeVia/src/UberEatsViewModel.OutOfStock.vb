' Maintains the checklist that tells the customer which ordered items are unavailable.
' FillOutOfStockList builds one row per item in SelectedOrder's first cart, followed by indented
' rows for that item's modifiers, all starting as available. ItemOutOfStockClicked toggles a row
' and enables the notify button while any row is flagged, and OutOfStockNotifyCustomer sends the
' flagged rows.
Imports System.Collections.ObjectModel
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions.UberEats.Models
Imports SettingsHelpers
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel

#Region " Out of Stock "

    Private Sub FillOutOfStockList()

        Try

            Dim list As New List(Of OutOfStockInfo)

            For Each item As UberEatsOrdersListInfo.Item In SelectedOrder.carts(0).items

                list.Add(New OutOfStockInfo With {.ItemName = item.title, .IsOutOfStock = False, .CartItemId = item.cart_item_id, .OutOfStockText = TT_AVAILABLE})

                If item.selected_modifier_groups IsNot Nothing Then

                    For Each group As UberEatsOrdersListInfo.SelectedModifierGroup In item.selected_modifier_groups

                        For Each modifier As UberEatsOrdersListInfo.SelectedItem In group.selected_items

                            ' Modifier rows are indented and prefixed with >>, and each is keyed
                            ' by the modifier's own cart_item_id.
                            list.Add(New OutOfStockInfo With {.ItemName = $"        >>{modifier.title}", .IsOutOfStock = False, .CartItemId = modifier.cart_item_id, .OutOfStockText = TT_AVAILABLE})

                        Next

                    Next

                End If

            Next

            OutOfStockList = New ObservableCollection(Of OutOfStockInfo)(list)

            list = Nothing
            OutOfStockNotifyCustomerButtonEnabled = False

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub ItemOutOfStockClicked(ByVal cartId As String)

        Try

            ' Rows are matched by cart item id, so when two rows share an id only the first one
            ' toggles. An id with no matching row throws and is logged.
            Dim item As OutOfStockInfo = OutOfStockList.Where(Function(x) x.CartItemId = cartId).FirstOrDefault

            item.IsOutOfStock = Not item.IsOutOfStock

            OutOfStockNotifyCustomerButtonEnabled = OutOfStockList.Where(Function(x) x.IsOutOfStock).Any

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

End Class
