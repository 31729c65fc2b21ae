' Models the JSON body that reports fulfillment issues on an order, using only nested property
' classes with no logic of their own. A Rootobject carries the client and order identifiers and a
' list of issues. Each issue points to the affected root item, the requested versus available
' counts, an optional substitute item, a suspend time and a store response. Property names are
' snake_case with no attributes, so under default System.Text.Json settings the JSON keys must
' match them exactly.
Imports System.Text.Json.Serialization

Public Class UberEatsFulfillmentIssuesRequest

    Public Class Rootobject
        ''' <summary>
        ''' Stays Nothing when the key is absent from the JSON, so callers must check it before
        ''' iterating.
        ''' </summary>
        Public Property fulfillment_issues As List(Of Fulfillment_Issues)
        Public Property clientId As String
        Public Property orderId As String
    End Class

    Public Class Fulfillment_Issues
        Public Property issue_type As String
        Public Property action_type As String
        Public Property root_item As Root_Item
        Public Property item_availability As Item_Availability
        Public Property item_substitute As Item_Substitute
        ''' <summary>
        ''' This Date is not nullable, so a missing value deserializes to Date.MinValue and
        ''' serialization always writes a timestamp; absent and minimum cannot be told apart.
        ''' </summary>
        Public Property suspend_until As Date
        Public Property store_response As String
    End Class

    Public Class Root_Item
        Public Property id As String
        Public Property cart_item_id As String
        Public Property title As String
        Public Property external_data As String
        Public Property customer_id As String
        Public Property quantity As Quantity
        Public Property default_quantity As Default_Quantity
        Public Property customer_requests As Customer_Requests
        Public Property selected_modifier_groups As List(Of Selected_Modifier_Groups)
        Public Property picture_url As String
        Public Property fulfillment_action As Fulfillment_Action
    End Class

    Public Class Quantity
        ''' <summary>
        ''' Defaults to 0 when absent, so a zero amount and a missing one look the same; unit is
        ''' free text that goes with the amount.
        ''' </summary>
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Default_Quantity
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Customer_Requests
        Public Property allergy As Allergy
        Public Property special_instructions As String
    End Class

    Public Class Allergy
        Public Property allergens As List(Of String)
        Public Property instructions As String
    End Class

    Public Class Fulfillment_Action
        Public Property action_type As String
        Public Property item_substitutes As Item_Substitutes
    End Class

    ''' <summary>
    ''' Has no members, so under default serializer settings any content of this object is dropped
    ''' on read, and it writes back as an empty object.
    ''' </summary>
    Public Class Item_Substitutes
    End Class

    Public Class Selected_Modifier_Groups
        Public Property id As String
        Public Property title As String
        Public Property external_data As String
        Public Property selected_items As List(Of Selected_Items)
        Public Property removed_items As List(Of Removed_Items)
    End Class

    Public Class Selected_Items
    End Class

    Public Class Removed_Items
    End Class

    Public Class Item_Availability
        ''' <summary>
        ''' Compares what was asked for with what can be supplied. For example, a requested amount
        ''' of 3 with an available amount of 1 describes a partial shortage.
        ''' </summary>
        Public Property items_requested As Items_Requested
        Public Property items_available As Items_Available
    End Class

    Public Class Items_Requested
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Items_Available
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Item_Substitute
        Public Property id As String
        Public Property cart_item_id As String
        Public Property title As String
        Public Property external_data As String
        Public Property customer_id As String
        ''' <summary>
        ''' Quantity1 and the other numbered types match their unnumbered twins field for field but
        ''' are distinct classes, so values from Root_Item cannot be assigned here without copying.
        ''' </summary>
        Public Property quantity As Quantity1
        Public Property default_quantity As Default_Quantity1
        Public Property customer_requests As Customer_Requests1
        Public Property selected_modifier_groups As List(Of Selected_Modifier_Groups1)
        Public Property picture_url As String
        Public Property fulfillment_action As Fulfillment_Action1
    End Class

    Public Class Quantity1
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Default_Quantity1
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Customer_Requests1
        Public Property allergy As Allergy1
        Public Property special_instructions As String
    End Class

    Public Class Allergy1
        Public Property allergens As List(Of String)
        Public Property instructions As String
    End Class

    Public Class Fulfillment_Action1
        Public Property action_type As String
        Public Property item_substitutes As Item_Substitutes1
    End Class

    Public Class Item_Substitutes1
    End Class

    Public Class Selected_Modifier_Groups1
        Public Property id As String
        Public Property title As String
        Public Property external_data As String
        Public Property selected_items As List(Of Selected_Items1)
        Public Property removed_items As List(Of Removed_Items1)
    End Class

    Public Class Selected_Items1
    End Class

    Public Class Removed_Items1
    End Class

End Class
