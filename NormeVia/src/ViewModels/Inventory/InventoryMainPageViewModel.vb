' Turns a string button id into a page navigation request sent over the default weak-reference
' messenger. The constructor binds a relay command to the handler, which matches the id
' case-insensitively and sends a push message naming the page type. Unknown ids send nothing, and
' exceptions are logged rather than thrown.
Imports System.Windows.Input
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.Inventory
Public Class InventoryMainPageViewModel
    Inherits BaseViewModel
    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set
            ' Skips the change notification when the same command is assigned again.
            If Equals(_MainButtonCommand, Value) Then Return
            _MainButtonCommand = Value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property
    Public Sub New()
        Try
            MainButtonCommand = New RelayCommand(Of String)(Sub(x) MainButtonClicked(x))
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MainButtonClicked(ByVal id As String)
        Try
            ' With ToLower, "Count" and "COUNT" both match "count"; a null id throws here and is
            ' logged below.
            Select Case id.ToLower
                Case "count"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.InventoryCount})
                Case "receive"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.InventoryReceive})
                Case "shrinkage"
                    WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.InventoryShrinkage})

            End Select
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub
End Class
End Namespace
