' Renders an order as plain text for the screen and for the mini report printer. The text has a
' centred heading, labelled header fields, an optional scheduled delivery window, the customers,
' the special instructions, and every cart's items with their modifiers. OrderSummary joins the
' sections and calls the two formatters. GetOrders stores the result on each order and prints it
' once for newly offered orders. Each function returns the word error when anything inside it
' throws, so that word can stand in place of a whole section.
Imports System.Environment
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports mastercharge
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

#Region " Order Summary "

    Private Function OrderSummary(ByVal order As UberEatsOrdersListInfo.Datum) As String

        Try

            Dim value As String = ""

            ' The same width of 40 is passed for every centred heading.
            value &= CenterLineRpt("UberEats Order Summary", 40) & NewLine & NewLine

            value &= ExpandLineRpt("ID: ", order.id) & NewLine
            value &= ExpandLineRpt("Created: ", order.created_time.ToString) & NewLine
            value &= ExpandLineRpt("Order State: ", order.state) & NewLine
            value &= ExpandLineRpt("Order Status: ", order.status) & NewLine
            ' The preparation line appears only when the value is present and non-empty. Nothing
            ' or an empty string drops the whole line.
            If order.preparation_status IsNot Nothing AndAlso order.preparation_status.Length > 0 Then value &= ExpandLineRpt("Preparation Status: ", order.preparation_status) & NewLine
            value &= ExpandLineRpt("Platform: ", order.status) & NewLine
            value &= ExpandLineRpt("Store: ", order.store.name) & NewLine
            ' Underscores become spaces, so a type such as DINE_IN prints as DINE IN.
            value &= ExpandLineRpt("Fulfillment: ", order.fulfillment_type.Replace("_", " ")) & NewLine
            value &= ExpandLineRpt("Accuracy Risk: ", order.is_order_accuracy_risk.ToString) & NewLine

            ' GetOrders sets IsScheduled before calling this, so the scheduled section appears
            ' only for orders that have passed through that loop.
            If order.IsScheduled Then

                value &= NewLine

                value &= CenterLineRpt("SCHEDULED ORDER TARGET DELIVERY TIME", 40) & NewLine

                value &= ExpandLineRpt("Start: ", order.scheduled_order_target_delivery_time_range.start_time.ToString) & NewLine

                value &= ExpandLineRpt("End: ", order.scheduled_order_target_delivery_time_range.end_time.ToString) & NewLine

                value &= NewLine

            End If

            value &= NewLine

            value &= FormatCustomer(order)

            ' Special instructions come only from the first cart, while the item section walks
            ' every cart. An order with no carts throws here, and the whole summary becomes error.
            If order.carts(0).special_instructions IsNot Nothing AndAlso order.carts(0).special_instructions.Length > 0 Then

                value &= NewLine
                value &= "SPECIAL INSTRUCTIONS" & NewLine
                value &= order.carts(0).special_instructions & NewLine

            End If

            value &= NewLine

            value &= FormatOrderItems(order.carts)

            Return value

        Catch ex As Exception
            ex.WriteErrorLog
            Return "error"
        End Try

    End Function

    ''' <summary>
    ''' Lists every customer, adding the phone and membership lines only for customers with a
    ''' contact. The membership value belongs to the order, so it repeats once for each such
    ''' customer.
    ''' </summary>
    Private Function FormatCustomer(ByVal order As UberEatsOrdersListInfo.Datum) As String

        Try

            Dim value As String = ""

            For Each customer As UberEatsOrdersListInfo.Customer In order.customers

                value &= customer.name.display_name & NewLine
                value &= "Past Order Count: " & customer.order_history.past_order_count & NewLine

                If customer.contact IsNot Nothing Then

                    value &= customer.contact.phone.number & NewLine
                    value &= ExpandLineRpt("Has Membership Pass: ", order.has_membership_pass) & NewLine

                End If

            Next

            Return value

        Catch ex As Exception
            ex.WriteErrorLog
            Return "error"
        End Try

    End Function

    Private Function FormatOrderItems(ByVal carts As List(Of Cart)) As String

        Try

            Dim value As String = ""

            For Each cart As Cart In carts

                Dim items As List(Of UberEatsOrdersListInfo.Item) = cart.items

                For Each item As UberEatsOrdersListInfo.Item In items

                    ' Each item line is the quantity, two spaces, then the title. For example,
                    ' quantity 2 of Fries gives "2  Fries".
                    value &= item.quantity.amount.ToString & "  " & item.title & NewLine

                    If item.selected_modifier_groups IsNot Nothing Then

                        For Each group As SelectedModifierGroup In item.selected_modifier_groups

                            ' Modifiers are indented three spaces under their item. A group whose
                            ' selected_items is Nothing throws here, and the item section becomes
                            ' error.
                            For Each modifierItem As SelectedItem In group.selected_items

                                value &= "   " & modifierItem.title & NewLine

                            Next

                        Next

                    End If

                Next

            Next

            Return value

        Catch ex As Exception
            ex.WriteErrorLog
            Return "error"
        End Try

    End Function

#End Region

End Class
