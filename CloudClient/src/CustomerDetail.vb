' Delivery-address record for a customer that notifies listeners through INotifyPropertyChanged.
' Setting Distance or Duration stores the value, then rebuilds DistanceDurationText and the
' background colour name DistanceDurationTextBG, then raises PropertyChanged. Only the changed
' property's own name is raised, not the two derived NotMapped properties. Errors in the
' constructor and in the rebuild are written to ErrorLog and swallowed.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports SettingsHelpers

Public Class CustomerDetail
    Implements INotifyPropertyChanged
#Region "Public Properties"
    <Key>
    Public Property CustomerDetailsId As Integer
    Public Property CustomerId As Integer
    Public Property DeliveryZoneId As Integer
    Public Property StreetNumber As String
    Public Property Street As String
    Public Property Street2 As String
    Public Property Street3 As String 'Not really used Maybe in future
    Public Property City As String
    Public Property Region As String
    Public Property PostalCode As String
    Public Property Notes As String
    Public Property StoreId As String
    Public Property IsSynced As Boolean
    Public Property RowGuid As Guid
    ''' <summary>
    ''' The setter runs SetDistanceDurationText before raising the event, so a listener sees the
    ''' text already rebuilt.
    ''' </summary>
    <StringLength(20)>
    Public Property Distance As String
        Get
            Return _distance
        End Get
        Set
            _distance = Value
            SetDistanceDurationText()
            OnPropertyChanged("Distance")
        End Set
    End Property
    <NotMapped>
    Public Property DistanceDurationText As String
    <NotMapped>
    Public Property DistanceDurationTextBG As String
    <StringLength(25)>
    Public Property Duration As String
        Get
            Return _duration
        End Get
        Set
            _duration = Value
            SetDistanceDurationText()
            OnPropertyChanged("Duration")
        End Set
    End Property
    <StringLength(35)>
    Public Property Geocode As String
#End Region

    ''' <summary>
    ''' Sets defaults before any property is assigned: a Transparent background, a fresh RowGuid,
    ''' IsSynced False and zone 0.
    ''' </summary>
    Public Sub New()
        Try
            DistanceDurationTextBG = "Transparent"
            RowGuid = Guid.NewGuid
            IsSynced = False
            DeliveryZoneId = 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, ".ctor")
        End Try
    End Sub
    ''' <summary>
    ''' Duration is checked first, so assigning Distance while Duration is still Nothing leaves the
    ''' text unchanged until Duration is set.
    ''' </summary>
    Private Sub SetDistanceDurationText()
        Try
            Dim trimAmountString As String
            If Duration Is Nothing Then Exit Sub
            ' For example, "3.2 km" and "8 mins" give "3.2 km / 8 mins", while an empty Duration
            ' gives just "3.2 km".
            DistanceDurationText = Distance
            If Duration.Length > 0 Then
                DistanceDurationText &= " / " & Duration
            End If

            ' Keeps only digits, dots and commas, so "3.2 km" becomes "3.2". A null Distance has
            ' length 0 and yields an empty string.
            trimAmountString = String.Empty
            For i = 1 To Len(Distance)
                If IsNumeric(Mid(Distance, i, 1)) Or Mid(Distance, i, 1) = "." Or Mid(Distance, i, 1) = "," Then
                    trimAmountString &= Mid(Distance, i, 1)
                End If
            Next
            ' An empty or non-numeric remainder gives Transparent. "3.2" converts through CLng to
            ' 3, and either branch then gives DimGray.
            If IsNumeric(trimAmountString) = False Then
                DistanceDurationTextBG = "Transparent"
            Else
                If CLng(trimAmountString) > 5 Then
                    DistanceDurationTextBG = "DimGray"
                Else
                    DistanceDurationTextBG = "DimGray"
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetDistanceDurationText")
        End Try
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    ''' <summary>
    ''' Backing fields for Distance and Duration, needed because their setters run extra steps.
    ''' </summary>
    Private _distance As String
    Private _duration As String
End Class
