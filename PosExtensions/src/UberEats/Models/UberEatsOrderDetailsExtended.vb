' Defines the object graph that an order payload in JSON is read into. Rootobject holds one Order,
' and Order branches out into store, customers, deliveries, carts, payment, preparation time and
' action eligibility. Each of these is a nested class with plain auto-properties and no logic.
' Property names keep the payload's snake_case spelling, so a serializer that matches members by
' name can fill them without mapping attributes. Nothing here validates or computes anything.
' Absent keys leave type defaults, so readers must check for Nothing before walking the graph.
Option Strict On
Option Explicit On
Imports Newtonsoft.Json


Namespace UberEats.Models
''' <summary>
''' The outer class has no members of its own and only scopes the nested types, so code outside
''' refers to them as UberEatsOrderDetailsExtended.Order, UberEatsOrderDetailsExtended.Cart and so
''' on, and same-named types elsewhere in UberEats.Models do not clash with them.
''' </summary>
Public Class UberEatsOrderDetailsExtended
    ''' <summary>
    ''' Top-level wrapper around a single order key; if that key is missing, order stays Nothing and
    ''' every path below it must be guarded.
    ''' </summary>
    Public Class Rootobject
        Public Property order As Order
    End Class

    Public Class Order
        Public Property id As String
        Public Property display_id As String
        ''' <summary>
        ''' state and status are two independent strings, and nothing here ties one to the other, so
        ''' code that branches on order progress must choose which one it reads.
        ''' </summary>
        Public Property state As String
        Public Property ordering_platform As String
        Public Property store As Store
        ''' <summary>
        ''' Lists stay Nothing when their key is absent, not empty, so customers, deliveries and
        ''' carts need a null check before being iterated.
        ''' </summary>
        Public Property customers As List(Of Customer)
        Public Property deliveries As List(Of Delivery)
        Public Property carts As List(Of Cart)
        Public Property payment As Payment
        Public Property status As String
        ''' <summary>
        ''' A non-nullable DateTime stays at DateTime.MinValue when the key is absent, so a missing
        ''' time looks like a real date unless callers test for MinValue; created_time and the
        ''' delivery and pickup times behave the same way.
        ''' </summary>
        Public Property estimated_unfulfilled_at As DateTime
        Public Property is_order_accuracy_risk As Boolean
        Public Property store_instructions As String
        Public Property preparation_time As Preparation_Time
        Public Property action_eligibility As Action_Eligibility
        Public Property fulfillment_type As String
        Public Property created_time As DateTime
        Public Property has_membership_pass As Boolean
    End Class

    Public Class Store
        Public Property id As String
        Public Property name As String
        ''' <summary>
        ''' Kept as text; no DateTime in this graph is converted with it, so any shift to
        ''' store-local time is up to the caller.
        ''' </summary>
        Public Property timezone As String
        ''' <summary>
        ''' Each entry pairs a value with a type string, and the list carries no index by type, so
        ''' finding one identifier means scanning it.
        ''' </summary>
        Public Property partner_identifiers As List(Of Partner_Identifiers)
    End Class

    Public Class Partner_Identifiers
        Public Property value As String
        Public Property type As String
    End Class

    Public Class Payment
        Public Property payment_detail As Payment_Detail
        Public Property tax_reporting As Tax_Reporting
        ''' <summary>
        ''' Typed as Object, so it takes whatever token shape the payload sends (with Json.NET an
        ''' array or object arrives as a JToken); under Option Strict On any use needs an explicit
        ''' cast or type check.
        ''' </summary>
        Public Property tender_types As Object
    End Class

    Public Class Payment_Detail
        ''' <summary>
        ''' Every member here has its own class even where shapes match, so each section is read
        ''' through its own type rather than through one shared total type.
        ''' </summary>
        Public Property order_total As Order_Total
        Public Property item_charges As Item_Charges
        Public Property fees As Fees
        Public Property promotions As Promotions
        Public Property taxes_withheld As Taxes_Withheld
        Public Property currency_code As String
        Public Property marketplace_fee_due_to_uber As Marketplace_Fee_Due_To_Uber
    End Class

    ''' <summary>
    ''' Same shape as Total, Total2, Total3, Order_Total_Excluding_Promos and
    ''' Marketplace_Fee_Due_To_Uber, but each has its own numbered Net, Tax and Gross classes, so
    ''' instances cannot be assigned across them and shared handling needs explicit mapping.
    ''' </summary>
    Public Class Order_Total
        Public Property net As Net
        Public Property tax As Tax
        Public Property gross As Gross
        Public Property display_amount As String
        ''' <summary>
        ''' Only a flag copied from the payload; no code here checks that gross equals net plus tax
        ''' or recomputes either side.
        ''' </summary>
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net
        ''' <summary>
        ''' Long, as every amount_e5 here, so amounts past the 32-bit range still deserialize. The
        ''' formatted string is separate text and is not derived from this value.
        ''' </summary>
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Item_Charges
        Public Property total As Total
        Public Property price_breakdown As List(Of Price_Breakdown)
    End Class

    ''' <summary>
    ''' The Net1, Tax1 and Gross1 classes it points to match Net, Tax and Gross field for field but
    ''' are distinct types, for the reason given at Order_Total.
    ''' </summary>
    Public Class Total
        Public Property net As Net1
        Public Property tax As Tax1
        Public Property gross As Gross1
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net1
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax1
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross1
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    ''' <summary>
    ''' Tied to a cart line only by the cart_item_id string, which Item1 and Selected_Items also
    ''' carry; there is no object reference, so joining breakdown rows to cart items means comparing
    ''' those strings.
    ''' </summary>
    Public Class Price_Breakdown
        Public Property cart_item_id As String
        Public Property price_type As String
        Public Property quantity As Quantity
        ''' <summary>
        ''' total and unit each carry only a gross amount with no net or tax part, and nothing
        ''' checks that unit times quantity equals total.
        ''' </summary>
        Public Property total As Total1
        Public Property unit As Unit
    End Class

    ''' <summary>
    ''' Quantity, Quantity1, Quantity2 and Default_Quantity share the same amount and unit shape as
    ''' separate classes; amount defaults to 0 when absent.
    ''' </summary>
    Public Class Quantity
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Total1
        Public Property gross As Gross2
        Public Property display_amount As String
    End Class

    Public Class Gross2
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Unit
        Public Property gross As Gross3
        Public Property display_amount As String
    End Class

    Public Class Gross3
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Fees
        ''' <summary>
        ''' Fees exposes only an aggregate total, with no per-fee entries.
        ''' </summary>
        Public Property total As Total2
    End Class

    Public Class Total2
        Public Property net As Net2
        Public Property tax As Tax2
        Public Property gross As Gross4
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net2
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax2
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross4
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Promotions
        Public Property total As Total3
        ''' <summary>
        ''' Kept beside the promotion total, not derived from it; nothing here checks that the two
        ''' relate to Order_Total.
        ''' </summary>
        Public Property order_total_excluding_promos As Order_Total_Excluding_Promos
    End Class

    Public Class Total3
        Public Property net As Net3
        Public Property tax As Tax3
        Public Property gross As Gross5
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net3
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax3
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross5
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Order_Total_Excluding_Promos
        Public Property net As Net4
        Public Property tax As Tax4
        Public Property gross As Gross6
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net4
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax4
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross6
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Taxes_Withheld
        ''' <summary>
        ''' Total4 has only a tax part, with no net or gross, so code written for the other totals
        ''' does not fit it.
        ''' </summary>
        Public Property total As Total4
    End Class

    Public Class Total4
        Public Property tax As Tax5
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Tax5
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Marketplace_Fee_Due_To_Uber
        Public Property net As Net5
        Public Property tax As Tax6
        Public Property gross As Gross7
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Net5
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax6
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Gross7
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax_Reporting
        ''' <summary>
        ''' Tax detail is kept apart from payment_detail, and nothing reconciles the per-item taxes
        ''' here with the order-level tax amounts.
        ''' </summary>
        Public Property breakdown As Breakdown
        Public Property origin As Origin
        Public Property destination As Destination
        Public Property remittance_info As List(Of Remittance_Info)
    End Class

    Public Class Breakdown
        ''' <summary>
        ''' Item here is a tax breakdown line, a different class from Item1, which holds cart lines,
        ''' despite the similar names.
        ''' </summary>
        Public Property items As List(Of Item)
    End Class

    Public Class Item
        Public Property instance_id As String
        Public Property description As String
        Public Property gross_amount As Gross_Amount
        Public Property net_amount As Net_Amount
        Public Property total_tax As Total_Tax
        ''' <summary>
        ''' Tax7 is not an amount class like the other numbered Tax types but a per-tax entry with
        ''' its own rate, amounts and jurisdiction.
        ''' </summary>
        Public Property taxes As List(Of Tax7)
    End Class

    Public Class Gross_Amount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Net_Amount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Total_Tax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Tax7
        Public Property is_inclusive As Boolean
        ''' <summary>
        ''' Kept as the text that was sent; nothing parses it, so any arithmetic with the rate needs
        ''' an explicit conversion.
        ''' </summary>
        Public Property rate As String
        Public Property calculated_tax As Calculated_Tax
        Public Property taxable_amount As Taxable_Amount
        Public Property imposition As Imposition
        Public Property jurisdiction As Jurisdiction
        Public Property tax_remittance As String
    End Class

    Public Class Calculated_Tax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Taxable_Amount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Imposition
        Public Property name As String
        Public Property description As String
    End Class

    Public Class Jurisdiction
        Public Property name As String
        Public Property level As String
    End Class

    Public Class Origin
        Public Property id As String
        Public Property country_iso2 As String
        Public Property postal_code As String
    End Class

    ''' <summary>
    ''' Same fields as Origin but a separate class, so the two cannot be swapped.
    ''' </summary>
    Public Class Destination
        Public Property id As String
        Public Property country_iso2 As String
        Public Property postal_code As String
    End Class

    ''' <summary>
    ''' Each entry has its own amount object, and the list has no total, so summing remittances
    ''' means adding amount_e5 values.
    ''' </summary>
    Public Class Remittance_Info
        Public Property entity As String
        Public Property type As String
        Public Property amount As Amount
    End Class

    Public Class Amount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Preparation_Time
        ''' <summary>
        ''' Integer seconds and the DateTime below are stored side by side with nothing keeping them
        ''' consistent, so code that sets one must update the other itself.
        ''' </summary>
        Public Property ready_for_pickup_time_secs As Integer
        Public Property source As String
        Public Property ready_for_pickup_time As DateTime
    End Class

    ''' <summary>
    ''' Each of the four actions pairs an is_eligible Boolean with a reason string in its own class.
    ''' A missing is_eligible key reads as False, so an absent flag looks the same as an ineligible
    ''' action.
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

    ''' <summary>
    ''' is_primary_customer marks one entry in Order.customers; Item1 holds a customer_id string, so
    ''' linking a cart line to a customer means comparing it with this id.
    ''' </summary>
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
        ''' Defaults to 0 when absent, which cannot be told apart from a reported count of zero.
        ''' </summary>
        Public Property past_order_count As Integer
    End Class

    Public Class Contact
        Public Property phone As Phone
    End Class

    Public Class Phone
        Public Property country_iso2 As String
        Public Property number As String
        ''' <summary>
        ''' Held as String, as is number, so leading zeros in the sent text survive where an Integer
        ''' would drop them.
        ''' </summary>
        Public Property pin_code As String
    End Class

    Public Class Delivery
        Public Property id As String
        Public Property status As String
        Public Property estimated_pick_up_time As DateTime
        Public Property interaction_type As String
        ''' <summary>
        ''' Each Delivery has its own estimated times, and the list may hold several entries, so no
        ''' single delivery time exists at order level.
        ''' </summary>
        Public Property estimated_drop_off_time As DateTime
    End Class

    Public Class Cart
        Public Property id As String
        Public Property revision_id As String
        Public Property items As List(Of Item1)
        Public Property special_instructions As String
        ''' <summary>
        ''' Reaching contain_alcoholic_item passes through restricted_items and alcohol, either of
        ''' which may be Nothing, so both need checks before the flag is read.
        ''' </summary>
        Public Property restricted_items As Restricted_Items
    End Class

    Public Class Restricted_Items
        Public Property alcohol As Alcohol
    End Class

    Public Class Alcohol
        Public Property contain_alcoholic_item As Boolean
    End Class

    Public Class Item1
        Public Property id As String
        Public Property cart_item_id As String
        Public Property customer_id As String
        Public Property title As String
        Public Property quantity As Quantity1
        Public Property customer_request As Customer_Request
        ''' <summary>
        ''' Each group's selected_items is itself a list, so a full read walks three levels: cart
        ''' item, modifier group, chosen option.
        ''' </summary>
        Public Property selected_modifier_groups As List(Of Selected_Modifier_Groups)
        Public Property picture_url As String
    End Class

    Public Class Quantity1
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Customer_Request
        Public Property special_instructions As String
    End Class

    Public Class Selected_Modifier_Groups
        Public Property id As String
        Public Property title As String
        Public Property selected_items As List(Of Selected_Items)
    End Class

    Public Class Selected_Items
        Public Property id As String
        Public Property cart_item_id As String
        Public Property title As String
        Public Property quantity As Quantity2
        ''' <summary>
        ''' Chosen and default quantity are separate objects, and nothing here computes the
        ''' difference; comparing their amount values, for example 2 against a default of 1, shows
        ''' one unit above the default.
        ''' </summary>
        Public Property default_quantity As Default_Quantity
    End Class

    Public Class Quantity2
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class Default_Quantity
        Public Property amount As Integer
        Public Property unit As String
    End Class
End Class
End Namespace
