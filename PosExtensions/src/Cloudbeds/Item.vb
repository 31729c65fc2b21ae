' Plain data classes describe a point-of-sale sale bound for a reservation or house account. A
' CustomItem holds the sale's items and payments, and each Item carries its own taxes and fees.
' postAdjustmentItemInfo carries a single amount, type and notes against a reservation. None of
' them hold logic: callers fill them in and pass them on.
Namespace Cloudbeds
Public Class CustomItem
    Public Property ReservationId As String
    Public Property HouseAccountId As Integer
    Public Property ReferenceId As String
    Public Property SubReservationId As String
    Public Property RoomId As String
    Public Property Items As New List(Of Item)
    ''' <summary>
    ''' Set when the object is constructed, so an unset sale date is the creation time rather than
    ''' an empty date.
    ''' </summary>
    Public Property SaleDate As Date = Now
    Public Property GuestId As Integer
    Public Property GuestName As String
    Public Property Payments As New List(Of Payment)
    Public Property ItemPaid As Boolean
End Class

Public Class Item
    Public Property AppItemId As String
    Public Property ItemSku As String
    Public Property ItemQuantity As Integer
    Public Property ItemPrice As Double
    Public Property ItemName As String
    Public Property ItemCategoryName As String
    Public Property ItemNote As String
    Public Property ItemTaxes As New List(Of ItemTax)
    Public Property ItemFees As New List(Of ItemFee)
End Class

Public Class Payment
    Public Property PaymentType As String
    Public Property Amount As Double
    Public Property Notes As Boolean
End Class

Public Class ItemTax
    Public Property TaxName As String
    Public Property TaxValue As Double
End Class

Public Class ItemFee
    Public Property FeeName As String
    Public Property FeeValue As Double
End Class
Public Class postAdjustmentItemInfo
    Public Property propertyId As Integer
    Public Property reservationId As String
    Public Property type As String

    Public Property amount As Double

    Public Property notes As String

    Public Property itemId As Integer
End Class

End Namespace
