''' <summary>
''' Holds one order's ID, customer contact details, delivery address, time, total and geocode text
''' as plain settable properties, with no logic or checks.
''' </summary>
Public Class GoogleMapsOrderInfo
    Public Property OrderId As Long
    Public Property CustomerName As String
    Public Property AddressStreet As String
    Public Property AddressNotes As String
    Public Property City As String
    Public Property PostalCode As String
    Public Property Phone As String
    Public Property OrderDateTime As Date
    Public Property OrderTotal As Double
    Public Property Geocode As String
End Class
