' Defines a tree of plain property classes that holds one order-details payload. It is entered
' through Root, whose order property leads to the store, customers, carts, payment and
' action-eligibility data. None of the classes has behavior, so data only flows from whatever
' fills the properties to the code that reads them. Money values are spread over many separate
' classes that share the same amount_e5, currency_code and formatted fields. The totals classes
' all reuse one net/tax/gross layout. A missing key leaves a property at its .NET default: Nothing
' for objects, strings and lists, and False, 0 or Date.MinValue for value types, so readers must
' check for Nothing before walking down the tree.
Namespace UberEats.Models
''' <summary>
''' Acts only as a container: every model is nested inside it and is referred to from outside as
''' UberEatsOrderDetailsInfo.Order, UberEatsOrderDetailsInfo.Root and so on, which scopes short
''' names such as Item or Total.
''' </summary>
Public Class UberEatsOrderDetailsInfo
    ''' <summary>
    ''' Groups four eligibility checks, each a separate class with the same is_eligible/reason pair;
    ''' a check absent from the payload leaves its property Nothing rather than an ineligible
    ''' object.
    ''' </summary>
    Public Class ActionEligibility
        Public Property adjust_ready_for_pickup_time As AdjustReadyForPickupTime
        Public Property mark_out_of_item As MarkOutOfItem
        Public Property cancel As Cancel
        Public Property mark_cannot_fulfill As MarkCannotFulfill
    End Class

    Public Class AdjustReadyForPickupTime
        ''' <summary>
        ''' Reads False both when the action is refused and when the key is absent, so False alone
        ''' does not tell the two apart.
        ''' </summary>
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Alcohol
        Public Property contain_alcoholic_item As Boolean
    End Class

    Public Class Amount
        ''' <summary>
        ''' Reading e5 as a 10^5 scale, 12.50 arrives as 1250000. Long, as every amount_e5 field,
        ''' so amounts above 21,474.83647 currency units still deserialize.
        ''' </summary>
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Breakdown
        Public Property items As List(Of Item)
    End Class

    ''' <summary>
    ''' Same shape as Amount: a tax of 0.83 arrives as 83000 here. Because the money classes are
    ''' distinct types, moving a value from one to another means copying field by field.
    ''' </summary>
    Public Class CalculatedTax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Cancel
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class Cart
        Public Property id As String
        Public Property revision_id As String
        ''' <summary>
        ''' Nothing when the payload has no items key, so code that sums a cart must handle both
        ''' Nothing and an empty list.
        ''' </summary>
        Public Property items As List(Of Item)
        Public Property restricted_items As RestrictedItems
    End Class

    Public Class Contact
        Public Property phone As Phone
    End Class

    Public Class Customer
        Public Property id As String
        Public Property name As Name
        Public Property order_history As OrderHistory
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

    Public Class Destination
        Public Property id As String
        Public Property country_iso2 As String
        Public Property postal_code As String
    End Class

    Public Class Fees
        Public Property total As Total
    End Class

    Public Class Gross
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class GrossAmount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Imposition
        Public Property name As String
        Public Property description As String
    End Class

    ''' <summary>
    ''' Used by both Cart.items and TaxReporting's Breakdown.items, so a change to this class
    ''' affects both lists.
    ''' </summary>
    Public Class Item
        Public Property id As String
        Public Property cart_item_id As String
        Public Property customer_id As String
        Public Property title As String
        Public Property quantity As Quantity
        Public Property customer_request As CustomerRequest
        Public Property selected_modifier_groups As List(Of SelectedModifierGroup)
        Public Property picture_url As String
        Public Property instance_id As String
        Public Property description As String
        Public Property gross_amount As GrossAmount
        Public Property net_amount As NetAmount
        Public Property total_tax As TotalTax
        ''' <summary>
        ''' Each Taxis entry carries its own rate and calculated tax; total_tax is stored
        ''' separately, and nothing here checks that it equals their sum.
        ''' </summary>
        Public Property taxes As List(Of Taxis)
    End Class

    Public Class ItemCharges
        Public Property total As Total
        Public Property price_breakdown As List(Of PriceBreakdown)
    End Class

    Public Class Jurisdiction
        Public Property name As String
        Public Property level As String
    End Class

    Public Class MarkCannotFulfill
        Public Property is_eligible As Boolean
        Public Property reason As String
    End Class

    Public Class MarketplaceFeeDueToUber
        Public Property net As Net
        Public Property tax As Tax
        Public Property gross As Gross
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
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

    Public Class Net
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class NetAmount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class Order
        Public Property id As String
        Public Property display_id As String
        Public Property state As String
        Public Property ordering_platform As String
        Public Property store As Store
        Public Property customers As List(Of Customer)
        Public Property carts As List(Of Cart)
        Public Property payment As Payment
        Public Property status As String
        Public Property preparation_status As String
        ''' <summary>
        ''' Non-nullable Date, so an absent key leaves Date.MinValue rather than Nothing; test for
        ''' that value to detect a missing time.
        ''' </summary>
        Public Property estimated_unfulfilled_at As Date
        Public Property is_order_accuracy_risk As Boolean
        Public Property preparation_time As PreparationTime
        Public Property action_eligibility As ActionEligibility
        Public Property fulfillment_type As String
        Public Property created_time As Date
        Public Property has_membership_pass As Boolean
    End Class

    Public Class OrderHistory
        Public Property past_order_count As Integer
    End Class

    ''' <summary>
    ''' Has the same five fields as Total, OrderTotalExcludingPromos and MarketplaceFeeDueToUber,
    ''' yet is a separate class, so code written for one cannot take another without mapping.
    ''' </summary>
    Public Class OrderTotal
        Public Property net As Net
        Public Property tax As Tax
        Public Property gross As Gross
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class OrderTotalExcludingPromos
        Public Property net As Net
        Public Property tax As Tax
        Public Property gross As Gross
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class Origin
        Public Property id As String
        Public Property country_iso2 As String
        Public Property postal_code As String
    End Class

    Public Class PartnerIdentifier
        Public Property value As String
        Public Property type As String
    End Class

    Public Class Payment
        Public Property payment_detail As PaymentDetail
        Public Property tax_reporting As TaxReporting
        ''' <summary>
        ''' Typed Object, so its runtime shape depends on the deserializer that fills it; callers
        ''' must inspect it before casting.
        ''' </summary>
        Public Property tender_types As Object
    End Class

    Public Class PaymentDetail
        Public Property order_total As OrderTotal
        Public Property item_charges As ItemCharges
        Public Property fees As Fees
        Public Property promotions As Promotions
        Public Property taxes_withheld As TaxesWithheld
        Public Property currency_code As String
        Public Property marketplace_fee_due_to_uber As MarketplaceFeeDueToUber
    End Class

    Public Class Phone
        Public Property country_iso2 As String
        Public Property number As String
        Public Property pin_code As String
    End Class

    Public Class PreparationTime
        ''' <summary>
        ''' Whole seconds, kept alongside ready_for_pickup_time; nothing here keeps the two
        ''' consistent, and 0 is also the value left when the key is absent.
        ''' </summary>
        Public Property ready_for_pickup_time_secs As Integer
        Public Property source As String
        Public Property ready_for_pickup_time As Date
    End Class

    ''' <summary>
    ''' Tied to cart items only through the cart_item_id text; matching an entry against
    ''' Item.cart_item_id is left to the caller.
    ''' </summary>
    Public Class PriceBreakdown
        Public Property cart_item_id As String
        Public Property price_type As String
        Public Property quantity As Quantity
        Public Property total As Total
        ''' <summary>
        ''' Per-unit price. With quantity.amount 3 and a unit gross amount_e5 of 400000 (4.00), a
        ''' total gross of 1200000 would be expected, but nothing here computes or checks that.
        ''' </summary>
        Public Property unit As Unit
    End Class

    Public Class Promotions
        Public Property total As Total
        Public Property order_total_excluding_promos As OrderTotalExcludingPromos
    End Class

    Public Class Quantity
        Public Property amount As Integer
        Public Property unit As String
    End Class

    Public Class RemittanceInfo
        Public Property entity As String
        Public Property type As String
        Public Property amount As Amount
    End Class

    Public Class RestrictedItems
        Public Property alcohol As Alcohol
    End Class

    ''' <summary>
    ''' Top-level entry point: the outer object of the payload must carry an order key, otherwise
    ''' order stays Nothing and every path below it is unavailable.
    ''' </summary>
    Public Class Root
        Public Property order As Order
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
        Public Property partner_identifiers As List(Of PartnerIdentifier)
    End Class

    Public Class Tax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class TaxableAmount
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    Public Class TaxesWithheld
        Public Property total As Total
    End Class

    Public Class Taxis
        Public Property is_inclusive As Boolean
        ''' <summary>
        ''' Kept as text, so any arithmetic on the rate needs the caller to parse it first.
        ''' </summary>
        Public Property rate As String
        Public Property calculated_tax As CalculatedTax
        Public Property taxable_amount As TaxableAmount
        Public Property imposition As Imposition
        Public Property jurisdiction As Jurisdiction
        ''' <summary>
        ''' Plain text alongside the structured fields; no remittance type is enforced here.
        ''' </summary>
        Public Property tax_remittance As String
    End Class

    Public Class TaxReporting
        Public Property breakdown As Breakdown
        Public Property origin As Origin
        Public Property destination As Destination
        Public Property remittance_info As List(Of RemittanceInfo)
    End Class

    ''' <summary>
    ''' Shared by Fees, ItemCharges, Promotions, TaxesWithheld and PriceBreakdown, so a change here
    ''' reaches all five. display_amount is separate text and is not derived from the numeric
    ''' fields.
    ''' </summary>
    Public Class Total
        Public Property net As Net
        Public Property tax As Tax
        Public Property gross As Gross
        Public Property display_amount As String
        Public Property is_tax_inclusive As Boolean
    End Class

    Public Class TotalTax
        Public Property amount_e5 As Long
        Public Property currency_code As String
        Public Property formatted As String
    End Class

    ''' <summary>
    ''' Carries only gross and display_amount, unlike Total, so no per-unit net or tax figure is
    ''' available from it.
    ''' </summary>
    Public Class Unit
        Public Property gross As Gross
        Public Property display_amount As String
    End Class


End Class
End Namespace
