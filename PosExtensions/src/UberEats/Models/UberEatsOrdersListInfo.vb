' Nested classes describe a list of orders as a tree of plain properties: RootObject holds the
' Datum orders, and each order reaches its store, customers, carts, items and modifier selections
' through child objects and lists. No type here has methods or validation, so every property keeps
' its type's default until a caller or serializer fills it. Reference-typed members, lists
' included, stay Nothing rather than empty when unset, so code walking the tree must check each
' level. Most names use a lowercase underscore form, while the Datum members from IsScheduled
' onward use a different naming style and are not set anywhere in this file.
Imports System.Collections.Generic

Namespace UberEats.Models
Public Class UberEatsOrdersListInfo
    Public Class RootObject
        ''' <summary>
        ''' An unset data is Nothing, not an empty list, so any loop over the orders needs a null
        ''' check first.
        ''' </summary>
        Public Property data As List(Of Datum)
    End Class

    Public Class Datum
        Public Property id As String
        Public Property display_id As String
        Public Property state As String
        Public Property ordering_platform As String
        Public Property store As Store
        Public Property customers As List(Of Customer)
        Public Property carts As List(Of Cart)
        Public Property status As String
        Public Property preparation_status As String
        Public Property is_order_accuracy_risk As Boolean
        Public Property store_instructions As String
        Public Property action_eligibility As ActionEligibility
        Public Property fulfillment_type As String
        Public Property scheduled_order_target_delivery_time_range As ScheduledOrderTargetDeliveryTimeRange
        ''' <summary>
        ''' Date is a value type, so an unset created_time reads as the minimum Date value instead
        ''' of Nothing; test for that value before treating it as a real time.
        ''' </summary>
        Public Property created_time As Date
        Public Property has_membership_pass As Boolean
        Public Property IsScheduled As Boolean
        Public Property ButtonText As String
        Public Property StatusColor As String
        Public Property StateColor As String

        Public Property AcceptOrderButtonVisible As Boolean

        Public Property MarkOrderReadyButtonVisible As Boolean

        Public Property OrderSummary As String

        Public Property CustomerName As String

        Public Property CustomerPhone As String
    End Class

    Public Class ActionEligibility
        ''' <summary>
        ''' The empty parentheses declare a parameterless property, the same as leaving them off;
        ''' they don't make these arrays.
        ''' </summary>
        Public Property adjust_ready_for_pickup_time() As AdjustReadyForPickupTime
        Public Property mark_out_of_item() As MarkOutOfItem
        Public Property cancel() As Cancel
        Public Property mark_cannot_fulfill() As MarkCannotFulfill
    End Class

    Public Class AdjustReadyForPickupTime
        ''' <summary>
        ''' Each of the four eligibility classes pairs is_eligible with a reason string, but they
        ''' are separate types with the same shape, so a change to one doesn't reach the others.
        ''' </summary>
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Alcohol
        ''' <summary>
        ''' Here too the parentheses only mark a parameterless property; this stays a single Boolean
        ''' that defaults to False.
        ''' </summary>
        Public Property contain_alcoholic_item() As Boolean
    End Class

    Public Class Cancel
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Cart
        Public Property id As String
        Public Property revision_id As String
        Public Property items As List(Of Item)
        Public Property special_instructions As String
        Public Property restricted_items As RestrictedItems
    End Class

    Public Class Contact
        Public Property phone As Phone
    End Class

    Public Class Customer
        Public Property id As String
        Public Property name As Name
        Public Property order_history As OrderHistory
        ''' <summary>
        ''' Customers come as a list, and this flag marks which entry is primary; it reads False
        ''' whenever it is never assigned.
        ''' </summary>
        Public Property is_primary_customer As Boolean
        Public Property contact As Contact
        Public Property can_respond_to_fulfillment_issues As Boolean
    End Class

    Public Class CustomerRequest
        Public Property special_instructions As String
    End Class

    Public Class DefaultQuantity
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Item
        Public Property id As String
        Public Property cart_item_id As String
        Public Property customer_id As String
        Public Property title As String
        Public Property quantity As Quantity
        Public Property customer_request As CustomerRequest
        Public Property selected_modifier_groups As List(Of SelectedModifierGroup)
        Public Property picture_url As String
        ''' <summary>
        ''' The initializer matches Boolean's own default, so an item whose data omits this field
        ''' reads as in stock.
        ''' </summary>
        Public Property out_of_stock As Boolean = False
    End Class

    Public Class MarkCannotFulfill
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class MarkOutOfItem
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Name
        Public Property display_name As String
        Public Property first_name As String
        Public Property last_name As String
    End Class

    Public Class OrderHistory
        Public Property past_order_count As Integer
    End Class

    Public Class PartnerIdentifier
        Public Property value As String
        Public Property type As String
    End Class

    Public Class Phone
        Public Property country_iso2 As String
        Public Property number As String
        Public Property pin_code As String
    End Class

    ''' <summary>
    ''' Quantity and DefaultQuantity have identical members but are distinct types, so a value of
    ''' one can't be assigned to a property of the other without copying its fields.
    ''' </summary>
    Public Class Quantity
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class RestrictedItems
        Public Property alcohol() As Alcohol
    End Class

    Public Class ScheduledOrderTargetDeliveryTimeRange
        ''' <summary>
        ''' Both ends are value-typed Dates, so an order with no range has Nothing for the whole
        ''' object, while a range object missing one end holds the minimum Date for that end.
        ''' </summary>
        Public Property start_time As Date
        Public Property end_time As Date
    End Class

    Public Class SelectedItem
        Public Property id As String
        Public Property cart_item_id As String
        Public Property title As String
        Public Property quantity As Quantity
        Public Property default_quantity As DefaultQuantity
    End Class

    Public Class SelectedModifierGroup
        Public Property id As String
        Public Property title As String
        Public Property selected_items As List(Of SelectedItem)
    End Class

    Public Class Store
        Public Property id As String
        Public Property name As String
        Public Property timezone As String
        ''' <summary>
        ''' Each identifier is a value and type string pair, so one store can carry several
        ''' identifiers of different types.
        ''' </summary>
        Public Property partner_identifiers As List(Of PartnerIdentifier)
    End Class
End Class
End Namespace
