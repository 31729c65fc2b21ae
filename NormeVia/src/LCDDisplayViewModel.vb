' Keeps a guest check background colour read from the registry and notifies bound views when it
' changes. The value loads at construction and again whenever a ViewModelInitialSetupMessage
' arrives through the default weak-reference messenger.
Option Strict On
Option Explicit On
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers


Public Class LCDDisplayViewModel
    Inherits BaseViewModel

    Private _GuestCheckBackground As String
    Public Property GuestCheckBackground() As String
        Get
            Return _GuestCheckBackground
        End Get
        Set(value As String)
            ' Ordinal equality skips the notification, so reloading an unchanged setting raises no
            ' PropertyChanged.
            If String.Equals(_GuestCheckBackground, value, StringComparison.Ordinal) Then Return
            _GuestCheckBackground = value
            OnPropertyChanged(NameOf(GuestCheckBackground))
        End Set
    End Property

    Sub New()
        Try
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me,
                Sub(r As Object, x As ViewModelInitialSetupMessage) InitialSetup())
            InitialSetup()
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Sub

    Public Sub InitialSetup()
        Try
            ' If the read throws, the error is logged and the previous colour stays.
            GuestCheckBackground = RegistryHelpers.RegRead("Peripherals\LCDDisplay", "GuestCheckBackgroundColor")
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Sub

End Class
