' Builds the fixed option lists that the Uber Eats panels offer: reasons for rejecting an order,
' reasons for adjusting its price, and fulfillment issue and action types. Each list starts as a
' hard-coded array of API codes. Each code becomes a pair whose Value is the code and whose
' Description is the code with underscores replaced by spaces. InitialSetup runs the four builders
' in turn, and because each builder catches its own errors, one failure does not stop the rest.
' The lists must exist before the reason handlers look values up in them.
Imports System.Collections.ObjectModel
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

#Region " Initial Setup "

    Public Sub InitialSetup()

        Try

            SetUberEatsDenyOrderReasons()
            SetAdjustOrderPriceReasons()
            SetUberEatsFulfillmentIssueTypes()
            SetUberEatsFulfillmentActionTypes()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub SetUberEatsDenyOrderReasons()

        Try

            ' These codes reach UberEatsCancelOrder unchanged through the selected pair's Value,
            ' so their spelling and case must stay exact. Only Description is reformatted for
            ' display.
            Dim values As String() = {
                "ITEM_ISSUE",
                "KITCHEN_CLOSED",
                "CUSTOMER_CALLED_TO_CANCEL",
                "RESTAURANT_TOO_BUSY",
                "ORDER_VALIDATION",
                "STORE_CLOSED",
                "TECHNICAL_FAILURE",
                "POS_NOT_READY",
                "POS_OFFLINE",
                "CAPACITY",
                "ADDRESS",
                "SPECIAL_INSTRUCTIONS",
                "PRICING",
                "UNKNOWN",
                "OTHER"
            }

            Dim reasons As New List(Of DescriptionStringValuePair)

            For Each value As String In values

                ' For example, CUSTOMER_CALLED_TO_CANCEL becomes Description CUSTOMER CALLED TO
                ' CANCEL with Value CUSTOMER_CALLED_TO_CANCEL.
                reasons.Add(New DescriptionStringValuePair With {.Description = value.Replace("_", " "), .Value = value})

            Next

            ' Only this list is sorted, by display text. OTHER therefore lands between ORDER
            ' VALIDATION and POS NOT READY instead of staying last, while the other lists keep
            ' their array order.
            reasons.Sort(Function(x, y) x.Description.CompareTo(y.Description))

            UberEatsDenyOrderReasons = New ObservableCollection(Of DescriptionStringValuePair)(reasons)

            reasons = Nothing

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub SetAdjustOrderPriceReasons()

        Try

            Dim values As String() = {
                "ADD_ON_UNAVAILABLE",
                "BIGGER_SIZE",
                "ITEM_SOLD_OUT",
                "NEW_ITEM_ADDED",
                "REMOVED_ITEM",
                "REQUESTED_ADD_ONS",
                "OTHER"
            }

            Dim reasons As New List(Of DescriptionStringValuePair)

            For Each value As String In values

                ' These reasons keep their array order, so OTHER stays at the end of the list.
                reasons.Add(New DescriptionStringValuePair With {.Description = value.Replace("_", " "), .Value = value})

            Next

            AdjustOrderPriceReasons = New ObservableCollection(Of DescriptionStringValuePair)(reasons)

            reasons = Nothing

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub SetUberEatsFulfillmentIssueTypes()

        Try

            ' OutOfStockNotifyCustomer writes OUT_OF_ITEM and ASK_CUSTOMER as literals that match
            ' entries in these two lists. Renaming a code here therefore does not change that
            ' request.
            Dim values As String() = {
                "OUT_OF_ITEM",
                "PARTIAL_AVAILABILITY",
                "OUT_OF_MODIFIER_OPTION",
                "CANNOT_FULFILL_ALLERGY_REQUEST",
                "CANNOT_FULFILL_MERCHANT_INSTRUCTION"
            }

            Dim reasons As New List(Of DescriptionStringValuePair)

            For Each value As String In values

                reasons.Add(New DescriptionStringValuePair With {.Description = value.Replace("_", " "), .Value = value})

            Next

            FulfillmentIssueTypes = New ObservableCollection(Of DescriptionStringValuePair)(reasons)

            reasons = Nothing

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub SetUberEatsFulfillmentActionTypes()

        Try

            Dim values As String() = {
                "SUBSTITUTE_ITEM",
                "CANCEL_ORDER",
                "REMOVE_ITEM",
                "REPLACE_FOR_ME",
                "ASK_CUSTOMER"
            }

            Dim reasons As New List(Of DescriptionStringValuePair)

            For Each value As String In values

                reasons.Add(New DescriptionStringValuePair With {.Description = value.Replace("_", " "), .Value = value})

            Next

            FulfillmentActionTypes = New ObservableCollection(Of DescriptionStringValuePair)(reasons)

            reasons = Nothing

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

End Class
