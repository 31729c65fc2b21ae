Imports System.ComponentModel.DataAnnotations

Namespace UberEats.Models
''' <summary>
''' Row for one stored order. Every String property starts as an empty string rather than Nothing,
''' so a new instance has no null text fields.
''' </summary>
Public Class UberEatsOrder
    ''' <summary>
    ''' The DataAnnotations Key attribute marks id as the primary key of this entity. Being an
    ''' Integer, it reads 0 until assigned.
    ''' </summary>
    <Key>
    Public Property id As Integer
    Public Property order_id As String = ""
    Public Property store_id As String = ""
    ''' <summary>
    ''' Both raw_data properties hold their content as one plain string, and nothing in this class
    ''' parses them.
    ''' </summary>
    Public Property raw_data_extended As String = ""
    Public Property raw_data_basic As String = ""
    ''' <summary>
    ''' An Integer, so it reads 0 until set, and 0 is how an unassigned link appears.
    ''' </summary>
    Public Property pos_order_id As Integer
    Public Property remote_ip As String = ""
    ''' <summary>
    ''' A non-nullable DateTime, so an unset time_stamp reads DateTime.MinValue rather than being
    ''' empty.
    ''' </summary>
    Public Property time_stamp As DateTime
End Class
End Namespace


Namespace UberEats.Models
''' <summary>
''' Container whose nested classes form an order tree. Rootobject is the top and holds one Order,
''' which in turn holds Store, Customer, Preparation_Time and Action_Eligibility objects.
''' </summary>
Public Class UberEatsOrderDetailsBasic
    Public Class Rootobject
        Public Property order As Order
    End Class

    Public Class Order
        Public Property id As String
        Public Property display_id As String
        Public Property state As String
        Public Property ordering_platform As String
        Public Property store As Store
        ''' <summary>
        ''' Typed as a single Customer, not a collection, so this property holds at most one
        ''' customer.
        ''' </summary>
        Public Property customers As Customer
        Public Property status As String
        ''' <summary>
        ''' The DateTime properties here cannot be Nothing; if never set they read
        ''' DateTime.MinValue.
        ''' </summary>
        Public Property estimated_unfulfilled_at As DateTime
        Public Property is_order_accuracy_risk As Boolean
        Public Property preparation_time As Preparation_Time
        Public Property action_eligibility As Action_Eligibility
        Public Property fulfillment_type As String
        Public Property created_time As DateTime
        Public Property has_membership_pass As Boolean
    End Class

    Public Class Store
        Public Property id As String
        Public Property name As String
        Public Property timezone As String
        Public Property partner_identifiers As Partner_Identifiers
    End Class

    Public Class Partner_Identifiers
        Public Property value As String
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Type so that it can serve as the property
        ''' name.
        ''' </summary>
        Public Property [type] As String
    End Class

    Public Class Preparation_Time
        Public Property ready_for_pickup_time_secs As Integer
        Public Property source As String
        Public Property ready_for_pickup_time As DateTime
    End Class

    ''' <summary>
    ''' Groups four actions, each modeled by its own class with the same pair of is_eligible and
    ''' reason.
    ''' </summary>
    Public Class Action_Eligibility
        Public Property adjust_ready_for_pickup_time As Adjust_Ready_For_Pickup_Time
        Public Property mark_out_of_item As Mark_Out_Of_Item
        Public Property cancel As Cancel
        Public Property mark_cannot_fulfill As Mark_Cannot_Fulfill
    End Class

    Public Class Adjust_Ready_For_Pickup_Time
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Mark_Out_Of_Item
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Cancel
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Mark_Cannot_Fulfill
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Customer
        Public Property id As String
        Public Property name As Name
        Public Property order_history As Order_History
        Public Property is_primary_customer As Boolean
        Public Property contact As Contact
        Public Property can_respond_to_fulfillment_issues As Boolean
    End Class

    Public Class Name
        Public Property display_name As String
        Public Property first_name As String
        Public Property last_name As String
    End Class

    Public Class Order_History
        ''' <summary>
        ''' An Integer count that reads 0 when not set.
        ''' </summary>
        Public Property past_order_count As Integer
    End Class

    Public Class Contact
        Public Property phone As Phone
    End Class

    Public Class Phone
        Public Property country_iso2 As String
        Public Property number As String
        Public Property pin_code As String
    End Class
End Class
End Namespace
