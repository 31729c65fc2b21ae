''' <summary>
''' Carries order-loading options as public mutable fields with no logic or checks, so any unset
''' field keeps its default of zero or False.
''' </summary>
Public Class OriginalLoadOrderParameters
    Public OrderId As Integer
    Public StayOnOrderEntryScreen As Boolean
    Public QuickServe As Boolean
    Public AutoSettle As Boolean
    Public PaymentMethod As Integer
    Public CurrentUserId As Integer
    Public CashDrawerId As Integer
    Public IsBarTabPreAuthFromOrderEntryScreen As Boolean
    Public IsBarTab As Boolean
End Class
