' Plain data holders for a hotel property's details. GetHotelDetailsResponseRoot is the top-level
' record and nests PropertyAddress, PropertyCurrency, PropertyImage and PropertyPolicy for grouped
' fields. Property names are in lower camel case, so a JSON serializer that matches by name fills
' identically named fields. None of the classes holds logic or shared state.
Imports System.Text.Json.Serialization

Public Class GetHotelDetailsResponseRoot
    Public Property propertyID As Integer
    Public Property propertyName As String
    Public Property propertyImage As List(Of PropertyImage)
    Public Property propertyDescription As String
    Public Property propertyCurrency As PropertyCurrency
    Public Property propertyPrimaryLanguage As String
    ''' <summary>
    ''' Elements are typed Object, so each element's runtime shape depends on what the serializer
    ''' produces.
    ''' </summary>
    Public Property propertyAdditionalPhotos As List(Of Object)
    Public Property propertyPhone As String
    Public Property propertyEmail As String
    Public Property propertyAddress As PropertyAddress
    Public Property propertyPolicy As PropertyPolicy
    Public Property propertyAmenities As List(Of String)
End Class

Public Class PropertyAddress
    Public Property propertyAddress1 As String
    Public Property propertyAddress2 As String
    Public Property propertyCity As String
    Public Property propertyState As String
    Public Property propertyZip As String
    Public Property propertyCountry As String
    ''' <summary>
    ''' Coordinates are stored as text, so callers must parse them before doing any arithmetic.
    ''' </summary>
    Public Property propertyLatitude As String
    Public Property propertyLongitude As String
End Class

Public Class PropertyCurrency
    Public Property currencyCode As String
    Public Property currencySymbol As String
    Public Property currencyPosition As String
End Class

Public Class PropertyImage
    Public Property thumb As String
    Public Property image As String
End Class

Public Class PropertyPolicy
    ''' <summary>
    ''' Times are kept as strings, and no format is enforced here.
    ''' </summary>
    Public Property propertyCheckInTime As String
    Public Property propertyCheckOutTime As String
    ''' <summary>
    ''' The flag is a Boolean, while the late checkout type and value beside it stay as strings.
    ''' </summary>
    Public Property propertyLateCheckOutAllowed As Boolean
    Public Property propertyLateCheckOutType As String
    Public Property propertyLateCheckOutValue As String
    Public Property propertyTermsAndConditions As String
End Class
