' Keeps permission ids, a number-pad input limit and currency formatting strings as bindable state
' on the shared view-model base, each backed by a private field. Every setter returns early when
' the new value equals the stored one. Otherwise it stores the value and raises PropertyChanged
' through ObservableObject, so bound views refresh only on real changes.
Imports PosExtensionsStandard
Imports CommunityToolkit.Mvvm.ComponentModel
Imports LormeTia
Imports MobileEntities

Namespace ViewModels.Base

Partial Public MustInherit Class BaseViewModel
    Inherits ObservableObject

#Region "Observable Properties"

    Private _ServerPermissionId As Int32

    Public Property ServerPermissionId As Int32
        Get
            Return _ServerPermissionId
        End Get
        Set(value As Int32)

            ' Integers compare by value, so assigning the same id again raises nothing; the field
            ' is zero until first set.
            If _ServerPermissionId = value Then
                Return
            End If

            _ServerPermissionId = value
            ' The field is written before notifying, so handlers that read the property see the
            ' new value.
            OnPropertyChanged(NameOf(ServerPermissionId))
        End Set
    End Property

    Private _DriverPermissionId As Int32

    Public Property DriverPermissionId As Int32
        Get
            Return _DriverPermissionId
        End Get
        Set(value As Int32)

            If _DriverPermissionId = value Then
                Return
            End If

            _DriverPermissionId = value
            OnPropertyChanged(NameOf(DriverPermissionId))
        End Set
    End Property

    Private _NumberPadInputLimit As Int32

    Public Property NumberPadInputLimit As Int32
        Get
            Return _NumberPadInputLimit
        End Get
        Set(value As Int32)

            ' Same guard as the ids: setting an unchanged limit skips the notification.
            If _NumberPadInputLimit = value Then
                Return
            End If

            _NumberPadInputLimit = value
            OnPropertyChanged(NameOf(NumberPadInputLimit))
        End Set
    End Property

    Private _CurrencySymbol As String

    Public Property CurrencySymbol As String
        Get
            Return _CurrencySymbol
        End Get
        Set(value As String)
            ' Ordinal comparison is case-sensitive and ignores culture. Two Nothing values count
            ' as equal, but Nothing versus an empty string counts as a change and notifies.
            If String.Equals(_CurrencySymbol, value, StringComparison.Ordinal) Then
                Return
            End If

            _CurrencySymbol = value
            OnPropertyChanged(NameOf(CurrencySymbol))
        End Set
    End Property

    Private _CurrencyDecimalSeparator As String

    Public Property CurrencyDecimalSeparator As String
        Get
            Return _CurrencyDecimalSeparator
        End Get
        Set(value As String)
            ' Same ordinal rule as the symbol.
            If String.Equals(_CurrencyDecimalSeparator, value, StringComparison.Ordinal) Then
                Return
            End If

            _CurrencyDecimalSeparator = value
            OnPropertyChanged(NameOf(CurrencyDecimalSeparator))
        End Set
    End Property

    Private _CurrencyGroupSeparator As String

    Public Property CurrencyGroupSeparator As String
        Get
            Return _CurrencyGroupSeparator
        End Get
        Set(value As String)
            ' Same ordinal rule as the other separators.
            If String.Equals(_CurrencyGroupSeparator, value, StringComparison.Ordinal) Then
                Return
            End If

            _CurrencyGroupSeparator = value
            OnPropertyChanged(NameOf(CurrencyGroupSeparator))
        End Set
    End Property

#End Region

End Class

End Namespace
