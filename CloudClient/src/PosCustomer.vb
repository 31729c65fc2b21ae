' Defines a customer record whose storage mapping is set by data annotations: CustomerId is the
' key, two text fields have length limits, and the properties marked NotMapped are held only in
' memory. The constructor sets defaults, such as a new RowGuid, IsSynced as False and empty user
' defined fields. Any exception it raises is logged rather than rethrown. Nullable flags and
' numbers let a row leave them unset.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports SettingsHelpers

Public Class PosCustomer
    Public Sub New()
        ' Each default is set inside Try, so a failure goes to ErrorLog.WriteErrorLog and
        ' construction still completes.
        Try
            Me.PhoneNumberType = 0
            ' Each new instance gets a distinct Guid.
            Me.RowGuid = Guid.NewGuid
            Me.IsSynced = False
            Me.UserDefinedField1 = String.Empty
            Me.UserDefinedField2 = String.Empty
            Me.UserDefinedField3 = String.Empty
            Me.TaxExempt = False
            Me.IsSynced = False
            Me.SendOffers = False
            Me.CustomerTypeId = 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
    <StringLength(255)>
    Public Property AdditionalNotes() As String
    <Key>
    Public Property CustomerId() As Integer

    ''' <summary>
    ''' NotMapped properties such as this one exist only in memory and are not persisted with the
    ''' row.
    ''' </summary>
    <NotMapped>
    Public Property DeliveryChargeText() As String
    <NotMapped>
    Public Property DeliveryZoneText() As String
    Public Property LoyaltyCardId() As String
    Public Property LoyaltyCardTrack() As String
    <NotMapped>
    Public Property MapAddress() As String
    Public Property TaxExempt() As Boolean?
    Public Property RowGuid() As Guid
    Public Property IsSynced() As Boolean?
    <NotMapped>
    Public Property StoreId() As String

    <NotMapped>
    Public Property MerchantId() As String
    <StringLength(50)>
    Public Property PhoneNumber() As String
    <NotMapped>
    Public Property PhoneNumberText() As String

    Public Property PhoneNumberType() As Integer?

    <NotMapped>
    Public Property StreetNumberAndAddress() As String

    <NotMapped>
    Public Property CustomerGuid() As Guid


    Public Property IsBlocked() As Boolean?

    Public Property ReasonBlocked() As String

    Public Property CustomerImage() As Byte()
    Public Property SignatureImage() As Byte()

    Public Property UserDefinedField1() As String

    Public Property UserDefinedField2() As String
    Public Property UserDefinedField3() As String

    Public Property LastName() As String
    Public Property FirstName() As String
    Public Property Email() As String
    Public Property SendOffers() As Boolean?
    ''' <summary>
    ''' Unlike the nullable flags, this is a plain Integer, so it is never Nothing.
    ''' </summary>
    Public Property CustomerTypeId() As Integer
End Class
