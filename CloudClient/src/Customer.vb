' Customer record whose data-annotation attributes make CustomerId the key, require first name,
' last name, phone number and email, and cap most text properties at 50 characters. Billing,
' delivery and a second driver-address group with distance, duration and geocode all sit on this
' one type.
Imports System.ComponentModel.DataAnnotations

Public Class Customer

#Region "Public Properties"


    ''' <summary>
    ''' The Key attribute marks this as the identity; no value generation is declared here.
    ''' </summary>
    <Key>
    Public Property CustomerId As Integer

    <Required(ErrorMessage:="The first name is required")>
    <MaxLength(50)>
    Public Property FirstName As String
    <Required(ErrorMessage:="The last name is required")>
    <MaxLength(50)>
    Public Property LastName As String
    <MaxLength(50)>
    Public Property BusinessName As String
    <MaxLength(50)>
    Public Property BillingAddress As String
    <MaxLength(50)>
    Public Property BillingCity As String
    <MaxLength(50)>
    Public Property BillingRegion As String
    <MaxLength(50)>
    Public Property BillingPostalCode As String

    <MaxLength(50)>
    Public Property DeliveryAddress As String
    <MaxLength(50)>
    Public Property DeliveryAddress2 As String
    <MaxLength(50)>
    Public Property DeliveryCity As String
    <MaxLength(50)>
    Public Property DeliveryRegion As String
    <MaxLength(50)>
    Public Property DeliveryPostalCode As String

    ''' <summary>
    ''' Both Required and MaxLength apply, so an empty number or one of 51 characters fails
    ''' validation.
    ''' </summary>
    <MaxLength(50)>
    <Required(ErrorMessage:="The phone number is required")>
    Public Property PhoneNumber As String
    Public Property PhoneIsMobile As Boolean
    Public Property AllowSMS As Boolean
    <Required(ErrorMessage:="The email address is required")>
    <Display(Name:="Email")> ' N.B This name has to be unique as that is what will be fetched from view
    <MaxLength(50)>
    Public Property Email As String
    Public Property AllowEmail As Boolean

    <MaxLength(50)>
    Public Property LoyaltyCard As String

    ''' <summary>
    ''' UserName and MerchantId carry no attributes, so validation accepts a null or any length.
    ''' </summary>
    Public Property UserName As String
    <MaxLength(50)>
    Public Property MapCoordinates As String
    Public Property CustomerSince As Date
    Public Property MerchantId As String
    Public Property RowGuid As Guid
    ''' <summary>
    ''' Nullable, unlike CustomerDetail.IsSynced, so an unset value stays Nothing rather than False.
    ''' </summary>
    Public Property IsSynced As Boolean?

    'Below Is mostly driver table info - in this table because of one to one
    <StringLength(50)>
    Public Property NumberStreet As String
    <StringLength(50)>
    Public Property AddressStreet As String
    <StringLength(50)>
    Public Property AddressStreet2 As String
    <StringLength(50)>
    Public Property AddressCity As String
    <StringLength(50)>
    Public Property AddressRegion As String
    <StringLength(50)>
    Public Property AddressPostalCode As String
    <StringLength(255)>
    Public Property AdditionalNotes As String
    Public Property DeliveryZoneId As Integer?
    Public Property NonTaxable As Boolean?

    ''' <summary>
    ''' Distance, Duration and Geocode are stored as text with caps of 20, 25 and 35 characters, the
    ''' same limits CustomerDetail uses.
    ''' </summary>
    <StringLength(20)>
    Public Property Distance As String
    <StringLength(25)>
    Public Property Duration As String
    <StringLength(35)>
    Public Property Geocode As String

    Public Property PhoneNumberType As Integer?
#End Region
End Class
