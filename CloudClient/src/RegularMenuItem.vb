' Holds one menu item's data as a plain property bag with no behavior of its own. The
' DataAnnotations attributes are the only extra logic: they make RegularItemId the key and leave
' StoreId out of the mapped columns. A mapper that honors these attributes therefore treats each
' instance as a row keyed by RegularItemId, while StoreId lives only on the in-memory object.
Option Explicit On
Option Infer On

Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class RegularMenuItem
    ''' <summary>
    ''' Key makes RegularItemId the identity of each row, so to a mapper that honors the attribute,
    ''' two instances with the same value stand for the same item.
    ''' </summary>
    <Key>
    Public Property RegularItemId As Integer
    Public Property ItemName As String
    Public Property ItemDescription As String
    Public Property Language2 As String
    Public Property PrepText As String
    Public Property PrepTextLanguage2 As String
    Public Property Visibility As Integer
    Public Property ButtonPosition As Integer
    Public Property SKU As String
    Public Property MenuCategoryId As Integer
    ''' <summary>
    ''' Price is nullable, so Nothing is kept distinct from zero; code that reads it must check
    ''' HasValue or call GetValueOrDefault before doing arithmetic. BonusPrice,
    ''' PriceByWeightMultiplier, ContainerCharge, Deposit and WebPrice follow the same rule.
    ''' </summary>
    Public Property Price As Double?
    Public Property BonusPrice As Double?
    Public Property PLU As Integer
    Public Property PriceByWeight As Boolean
    Public Property PriceByWeightMultiplier As Double?
    Public Property PriceByWeightSuffix As String
    Public Property TaxRateId As Integer
    Public Property ContainerCharge As Double?
    Public Property Deposit As Double?
    Public Property OrderTypeId As Integer
    Public Property WebDescription As String
    Public Property AdditionalPrepTime As String
    Public Property FoodStampable As Boolean
    Public Property VerifyAge As Boolean
    Public Property Prep1 As Boolean
    Public Property Prep2 As Boolean
    Public Property Prep3 As Boolean
    Public Property Prep4 As Boolean
    Public Property Prep5 As Boolean
    Public Property Prep6 As Boolean
    Public Property Prep7 As Boolean
    Public Property Prep8 As Boolean
    Public Property Prep9 As Boolean
    Public Property Prep10 As Boolean
    Public Property Label1 As Boolean
    Public Property Label2 As Boolean
    Public Property Label3 As Boolean
    Public Property Label4 As Boolean
    Public Property Label5 As Boolean
    Public Property RestrictDays As Boolean
    Public Property Day1 As Boolean
    Public Property Day2 As Boolean
    Public Property Day3 As Boolean
    Public Property Day4 As Boolean
    Public Property Day5 As Boolean
    Public Property Day6 As Boolean
    Public Property Day7 As Boolean
    Public Property ButtonImageId As Integer
    Public Property RecipeImageId As Integer
    Public Property LoyaltyPointValue As Integer
    Public Property LoyaltyPointRedemption As Integer
    Public Property ExcludeFromSpecialPricing As Boolean
    Public Property ExcludeFromEventPricing As Boolean
    ''' <summary>
    ''' TimeOn and TimeOff are non-nullable Date values, so an unset one holds Date.MinValue rather
    ''' than Nothing.
    ''' </summary>
    Public Property TimeOn As Date
    Public Property TimeOff As Date
    Public Property Availability As Integer
    Public Property WebImageId As Integer
    Public Property dnButtonBackground As String
    Public Property dnButtonImagePathFill As String
    Public Property dnButtonForeground As String
    Public Property dnImageType As Integer
    Public Property dnImagePathId As Integer
    Public Property RetailFavorite As Boolean
    Public Property ExcludeFromDiscounts As Boolean
    Public Property ModifierGroupsVisibleRows As Integer
    Public Property ERPID As String
    Public Property RevenueCenterId As Integer
    Public Property ExcludeFromCombos As Boolean
    Public Property WebPrice As Double?
    ''' <summary>
    ''' Images are held as raw byte arrays that may be Nothing, while VectorImage carries its image
    ''' as text.
    ''' </summary>
    Public Property BitmapImage As Byte()
    Public Property VectorImage As String
    Public Property WebImage As Byte()

    ''' <summary>
    ''' NotMapped keeps StoreId out of the mapped columns, so its value is not stored with the row
    ''' and is Nothing on a freshly loaded instance until code sets it.
    ''' </summary>
    <NotMapped>
    Public Property StoreId As String

End Class
