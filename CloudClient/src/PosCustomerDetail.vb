' Data model for a customer address record, keyed by CustomerDetailsId and tied to a customer by
' CustomerId, with street parts, delivery zone and route values.
Imports System.ComponentModel.DataAnnotations
Imports SettingsHelpers

Public Class PosCustomerDetail
    ''' <summary>
    ''' Each new instance gets a fresh RowGuid, starts unsynced and in zone 0, and any exception is
    ''' logged rather than thrown.
    ''' </summary>
    Public Sub New()
        Try
            RowGuid = Guid.NewGuid()
            IsSynced = False
            DeliveryZoneId = 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    <Key>
    Public Property CustomerDetailsId As Integer
    Public Property CustomerId As Integer
    Public Property DeliveryZoneId As Integer
    Public Property StreetNumber As String
    Public Property Street As String
    Public Property Street2 As String
    Public Property Street3 As String
    Public Property City As String
    Public Property Region As String
    Public Property PostalCode As String
    Public Property Notes As String
    Public Property StoreId As String
    Public Property IsSynced As Boolean
    Public Property RowGuid As Guid
    Public Property Distance As String
    Public Property Duration As String
    Public Property Geocode As String

End Class
