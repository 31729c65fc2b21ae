''' <summary>
''' Nested classes describing one ticket record: a Rootobject wraps Location and Ticket, and Ticket
''' in turn groups table, billing, staff, order type, charges, discounts, payments and items.
''' </summary>
Public Class EatAppTicket


    ''' <summary>
    ''' Top of the nesting; detected_at and triggered_at are 32-bit Integers, so any value above
    ''' 2147483647 cannot be held in them.
    ''' </summary>
    Public Class Rootobject
        Public Property id As String
        Public Property event_id As String
        Public Property retries As Integer
        Public Property data_type As String
        Public Property action As String
        Public Property detected_at As Integer
        Public Property triggered_at As Integer
        Public Property location As Location
        Public Property ticket As Ticket
    End Class

    Public Class Location
        Public Property id As String
        Public Property name As String
    End Class

    ''' <summary>
    ''' Ticket links to each sub-record through a single property.
    ''' </summary>
    Public Class Ticket
        Public Property id As String
        ''' <summary>
        ''' Typed Object, so it accepts a value of any type or Nothing, and code that reads it has
        ''' to check the actual type before using it.
        ''' </summary>
        Public Property name As Object
        Public Property number As Integer
        Public Property void As Boolean
        Public Property open As Boolean
        Public Property status As String
        Public Property opened_at As Integer
        Public Property closed_at As Integer
        ''' <summary>
        ''' Also Object, unlike the Integer opened_at and closed_at, so an absent value can stay
        ''' Nothing instead of becoming zero.
        ''' </summary>
        Public Property voided_at As Object
        Public Property table As Table
        Public Property commercial As Commercial
        Public Property employee As Employee
        Public Property order_type As Order_Type
        ''' <summary>
        ''' This and the four collection-like properties below each hold one instance, not a list,
        ''' so a ticket carries at most one service charge, discount, payment, menu item and voided
        ''' item.
        ''' </summary>
        Public Property service_charges As Service_Charges
        Public Property discounts As Discount
        Public Property payments As Payment
        Public Property menu_items As Menu_Items
        Public Property voided_items As Voided_Items
    End Class

    Public Class Table
        Public Property id As String
        Public Property pos_id As String
        Public Property number As String
        Public Property name As Object
    End Class

    ''' <summary>
    ''' Money fields are Single, which keeps about seven significant digits; for example 1234567.89
    ''' is stored as 1234567.875.
    ''' </summary>
    Public Class Commercial
        Public Property guest_count As Integer
        Public Property payment_comments As String
        Public Property payment_type As String
        Public Property revenue_center_name As String
        Public Property revenue_center_pos_id As String
        Public Property items As Single
        Public Property dicount_total As Single
        Public Property inclusive_tax_total As Single
        Public Property other_charges_total As Single
        Public Property service_charges_total As Single
        Public Property sub_total As Single
        Public Property tax_total As Single
        Public Property tips As Single
        Public Property total As Single
        Public Property paid As Single
        ''' <summary>
        ''' due is an Integer, so it holds whole units only, while paid and total can carry
        ''' fractions.
        ''' </summary>
        Public Property due As Integer
    End Class

    Public Class Employee
        Public Property id As String
        Public Property pos_id As String
        Public Property check_name As String
        Public Property first_name As String
        Public Property last_name As String
    End Class

    Public Class Order_Type
        Public Property id As String
        Public Property pos_id As String
        Public Property name As String
    End Class

    Public Class Service_Charges
        Public Property id As String
        ''' <summary>
        ''' pos_id here is Object, while Discount, Menu_Items and Modifier use String; the Payment
        ''' pos_id is Object as well.
        ''' </summary>
        Public Property pos_id As Object
        Public Property name As String
        Public Property price As Single
        Public Property comment As Object
    End Class

    Public Class Discount
        Public Property id As String
        Public Property pos_id As String
        Public Property name As String
        Public Property type As String
        Public Property value As Single
        Public Property comment As Object
    End Class

    Public Class Payment
        Public Property id As String
        Public Property pos_id As Object
        Public Property type As String
        Public Property value As Single
        Public Property comment As String
        Public Property tip As Single
    End Class

    ''' <summary>
    ''' One ordered item with price, quantity and comment; its modifiers property holds a single
    ''' Modifier.
    ''' </summary>
    Public Class Menu_Items
        Public Property id As String
        Public Property pos_id As String
        Public Property name As String
        Public Property price As Single
        Public Property quantity As Integer
        Public Property menu_categories As String
        Public Property comment As String
        Public Property modifiers As Modifier
    End Class

    ''' <summary>
    ''' Uses the same field names as Menu_Items except modifiers, so it has no further nesting.
    ''' </summary>
    Public Class Modifier
        Public Property id As String
        Public Property name As String
        Public Property price As Single
        Public Property pos_id As String
        Public Property comment As String
        Public Property quantity As Integer
        Public Property menu_categories As String
    End Class

    ''' <summary>
    ''' Repeats the item fields and adds approver and type.
    ''' </summary>
    Public Class Voided_Items
        Public Property id As String
        Public Property pos_id As String
        Public Property name As String
        Public Property price As Single
        Public Property comment As String
        Public Property quantity As Integer
        Public Property menu_categories As String
        Public Property approver As String
        Public Property type As String
    End Class

End Class
