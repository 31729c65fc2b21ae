' Card is a data model in which CardID is the key, unmarked properties map to stored columns, and
' NotMapped properties hold totals, balances, transaction lists and per-operation result flags
' that are never persisted. New instances come with default dates, zeroed numbers, False flags and
' empty lists.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Public Class Card
    Public Sub New()
        ' Both dates run five years from local construction time, for example 10 March 2024
        ' becomes 10 March 2029. DateAdd moves a 29 February start to 28 February.
        Me.Expires = DateAdd(DateInterval.Year, 5, Now)
        Me.DeactivatedDateTime = DateAdd(DateInterval.Year, 5, Now)
    End Sub
    <Key>
    Public Property CardID As Int32? = 0
    Public Property MerchantId As String
    Public Property TrackData As String
    <System.ComponentModel.DataAnnotations.DisplayFormat(DataFormatString:="{0:MMMM dd, yyyy}", ApplyFormatInEditMode:=True)>
    Public Property Expires As Date?
    Public Property Deactivated As Boolean? = False
    Public Property DeactivatedDateTime As Date?
    Public Property DeactivatedUserName As String
    Public Property DeactivatedStoreId As String
    Public Property CustomerId As Int32? = 0
    <System.ComponentModel.DataAnnotations.DisplayFormat(DataFormatString:="{0:MMMM dd, yyyy}", ApplyFormatInEditMode:=True)>
    Public Property DateIssued As Date? = Now
    Public Property StoreId As String
    <NotMapped>
    Public Property StoreName As String
    Public Property PosUserName As String
    Public Property PosStationId As Int32? = 0
    Public Property CashierName As String
    Public Property CustomerName As String
    <NotMapped>
    Public Property GiftCardAddValueTotal As Double? = 0
    <NotMapped>
    Public Property GiftCardSalesTotal As Double? = 0
    <NotMapped>
    <System.ComponentModel.DataAnnotations.DisplayFormat(DataFormatString:="{0:c}", ApplyFormatInEditMode:=True)>
    Public Property GiftCardAvailableBalance As Double? = 0.0
    <NotMapped>
    Public Property LoyaltyCardBonusTotal As Double? = 0
    <NotMapped>
    Public Property LoyaltyCardRedeemedTotal As Double? = 0
    <NotMapped>
    <System.ComponentModel.DataAnnotations.DisplayFormat(DataFormatString:="{0:c}", ApplyFormatInEditMode:=True)>
    Public Property LoyaltyCardAvailableBalance As Double? = 0
    <NotMapped>
    Public Property InitialAmount As Double? = 0
    <NotMapped>
    Public Property IsLoyalty As Boolean? = False
    <NotMapped>
    Public Property IsSuccessful As Boolean? = False
    <NotMapped>
    Public Property TransactionId As Int32? = 0
    <NotMapped>
    Public Property ErrorMessage As String
    <NotMapped>
    Public Property ServiceURL As String
    <NotMapped>
    Public Property AlreadyActivated As Boolean? = False
    <NotMapped>
    Public Property Expired As Boolean? = False
    <NotMapped>
    Public Property InsufficientFunds As Boolean? = False
    <NotMapped>
    Public Property GiftCardTransactions As New List(Of GiftCardTransaction)
    <NotMapped>
    Public Property LoyaltyCardTransactions As New List(Of LoyaltyCardTransaction)
    <NotMapped>
    Public Property LastPosOrderId As Int32? = 0
    <NotMapped>
    Public Property RewardCardStatus As RewardCardStatus
    <NotMapped>
    Public Property NewActivation As Boolean? = False
End Class
