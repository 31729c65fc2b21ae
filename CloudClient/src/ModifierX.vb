' Entity row for one modifier in an optional group, holding a base price, five level prices and a
' revenue center id, with OptionalId as primary key.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class ModifierX
    <Key()> Public Property OptionalId As Integer
    Public Property OptionalGroupId As Integer
    Public Property OptionalName As String
    Public Property PrepText As String
    Public Property ModifierType As Integer
    Public Property ButtonPosition As Integer
    Public Property Price As Double
    Public Property PriceLevel1 As Double
    Public Property PriceLevel2 As Double
    Public Property PriceLevel3 As Double
    Public Property PriceLevel4 As Double
    Public Property PriceLevel5 As Double
    Public Property ERPID As String
    Public Property RevenueCenterId As Integer
    ''' <summary>
    ''' DisplayName, IsSelected and StoreId have no columns and hold in-memory state only;
    ''' DisplayName has no modifier, which Visual Basic treats as Public.
    ''' </summary>
    <NotMapped()>
    Property DisplayName As String
    <NotMapped()>
    Public Property IsSelected As Boolean
    <NotMapped()>
    Public Property StoreId As String
End Class
