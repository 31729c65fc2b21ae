' Holds one loyalty card transaction as a database entity, keyed by TransactionId, with order
' total, amount, points, cashier, station and void details. None of its properties has an
' initializer, so numbers start at 0, flags at False and DateTimeStamp at the default Date unless
' they are set.
Imports System
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class LoyaltyCardTransaction
    <Key>
    Public Property TransactionId() As Integer
    Public Property CardId() As Integer
    Public Property TrackData() As String
    Public Property MerchantId() As String
    Public Property StoreId() As String
    Public Property OrderId() As Integer
    Public Property TransactionType() As Integer
    ''' <summary>
    ''' OrderTotal and Amount both display as currency through "{0:c}", also when edited.
    ''' </summary>
    <DisplayFormat(ApplyFormatInEditMode:=True, DataFormatString:="{0:c}")>
    Public Property OrderTotal() As Double
    <DisplayFormat(ApplyFormatInEditMode:=True, DataFormatString:="{0:c}")>
    Public Property Amount() As Double
    Public Property Points() As Integer
    Public Property Cashier() As String
    Public Property PosStationId() As Integer
    Public Property DateTimeStamp() As Date
    Public Property [Void]() As Boolean
    Public Property VoidUser() As String
    Public Property VoidReason() As String
    Public Property IpAddress() As String
    ''' <summary>
    ''' StoreName and TransactionTypeDescription are not mapped to columns.
    ''' </summary>
    <NotMapped()>
    Public Property StoreName() As String
    <NotMapped()>
    Public Property TransactionTypeDescription() As String
End Class
