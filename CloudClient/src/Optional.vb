' Data model for an option record, keyed by OptionalId. Nullable columns such as the group, type
' and prices may be absent, while non-nullable integers and booleans default to 0 and False.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class [Optional]
    <Key()>
    Public Property OptionalId As Integer
    Public Property OptionalGroupId As Integer?
    Public Property OptionalName As String
    Public Property Language2 As String
    Public Property PrepText As String
    Public Property PrepTextLanguage2 As String
    Public Property Visibility As Integer?
    Public Property OptionalType As Integer?
    Public Property ButtonPosition As Integer?
    Public Property StoreOnly As Boolean
    Public Property WebOnly As Boolean
    ''' <summary>
    ''' Price and the five level prices are nullable, so an unset price stays Nothing rather than
    ''' becoming 0.
    ''' </summary>
    Public Property Price As Double?
    Public Property PriceLevel1 As Double?
    Public Property PriceLevel2 As Double?
    Public Property PriceLevel3 As Double?
    Public Property PriceLevel4 As Double?
    Public Property PriceLevel5 As Double?
    Public Property ButtonImageId As Integer
    Public Property RecipeImageId As Integer
    Public Property dnButtonBackground As String
    Public Property dnButtonImagePathFill As String
    Public Property dnButtonForeground As String
    Public Property dnImageType As Integer
    Public Property dnImagePathId As Integer
    Public Property ERPID As String
    Public Property RevenueCenterId As Integer
    ''' <summary>
    ''' NotMapped keeps DisplayName, IsSelected and StoreId out of storage, so they are never read
    ''' back and hold only in-memory state.
    ''' </summary>
    <NotMapped>
    Public Property DisplayName As String
    <NotMapped>
    Public Property IsSelected As Boolean
    <NotMapped>
    Public Property StoreId As String
End Class
