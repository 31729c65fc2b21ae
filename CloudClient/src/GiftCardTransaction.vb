' Holds one gift card transaction as a database entity: mapped properties record the card, store,
' station, cashier, amount, void details and a sync flag. The Not Mapped region holds extra values
' that are not stored in any column. Numeric fields start at 0, and the flags start False.
Imports System
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class GiftCardTransaction
    ''' <summary>
    ''' TransactionId is the primary key.
    ''' </summary>
    <Key>
    Public Property TransactionId() As Integer
    Public Property CardId() As Integer = 0
    Public Property TrackData() As String
    Public Property MerchantId() As String
    Public Property StoreId() As String
    Public Property PosStationId() As Integer = 0
    Public Property CashierName() As String
    Public Property TransactionType() As Integer = 0
    ''' <summary>
    ''' Amount is a Double that displays as currency through "{0:C}", including in edit mode.
    ''' </summary>
    <DataType(DataType.Currency), DisplayFormat(DataFormatString:="{0:C}", ApplyFormatInEditMode:=True)>
    Public Property Amount() As Double = 0
    ''' <summary>
    ''' Defaults to the local clock time when the object is constructed, not when it is saved.
    ''' </summary>
    Public Property DateTimeStamp() As Date = Now
    Public Property OrderId() As Integer = 0
    Public Property [Void]() As Boolean = False
    Public Property VoidUserName() As String
    ''' <summary>
    ''' Validation requires 5 to 100 characters when a reason is given; a missing (Nothing) reason
    ''' passes.
    ''' </summary>
    <StringLength(100, MinimumLength:=5, ErrorMessage:="The void reason must be at least 5 characters long.")>
    Public Property VoidReason() As String
    Public Property IpAddress() As String
    Public Property RowGuid() As Guid
    Public Property IsSynced() As Boolean = False
#Region "Not Mapped"
    ''' <summary>
    ''' Each instance gets its own new Card, so Card is not Nothing unless it is reassigned.
    ''' </summary>
    <NotMapped()>
    Public Property Card() As Card = New Card()
    <NotMapped()>
    Public Property IsSuccessful() As Boolean?
    <NotMapped()>
    Public Property ErrorMessage() As String
    <NotMapped()>
    Public Property ServiceUrl() As String
    <NotMapped()>
    Public Property StoreName() As String
    <NotMapped()>
    Public Property TransactionTypeDescription() As String
    <NotMapped()>
    Public Property OrderIdDisplay() As String
#End Region
End Class
