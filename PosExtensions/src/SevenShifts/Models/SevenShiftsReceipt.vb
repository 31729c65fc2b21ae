' Nests three plain classes under an empty outer class: Rootobject holds receipt-level fields plus
' lists of Receipt_Lines and Tip_Details. Nothing here validates or computes values, so totals,
' lines and tips are only what the builder assigns.
Namespace SevenShifts.Models
Public Class SevenShiftsReceipt

    Public Class Rootobject
        Public Property receipt_id As String
        Public Property location_id As Integer
        Public Property receipt_date As String
        ''' <summary>
        ''' Totals, discounts and tips are Integer, so no fractional part can be stored.
        ''' </summary>
        Public Property net_total As Integer
        Public Property gross_total As Integer
        Public Property total_receipt_discounts As Integer
        Public Property tips As Integer
        Public Property external_user_id As String
        Public Property revenue_center As String
        Public Property order_type As String
        Public Property status As String
        Public Property dining_option As String
        ''' <summary>
        ''' Both lists start empty rather than Nothing, so entries can be added straight away.
        ''' </summary>
        Public Property receipt_lines As List(Of Receipt_Lines) = New List(Of Receipt_Lines)
        Public Property tip_details As List(Of Tip_Details) = New List(Of Tip_Details)
    End Class

    Public Class Receipt_Lines
        Public Property external_category_ids As List(Of String) = New List(Of String)
        Public Property external_item_id As String
        Public Property quantity As Integer
        Public Property price As Integer
        Public Property gross_item_price As Integer
        Public Property net_item_price As Integer
        Public Property item_discount As Integer
        Public Property status As String
        ''' <summary>
        ''' This is the only Date field, while receipt_date is a String whose text format the caller
        ''' chooses.
        ''' </summary>
        Public Property created As Date
    End Class

    Public Class Tip_Details
        Public Property type As String
        Public Property value As Integer
    End Class

End Class
End Namespace
