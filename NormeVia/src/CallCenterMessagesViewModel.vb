' View model for a call-center messages panel that exposes two commands for binding. The button
' command maps a button id to hiding the panel or reloading store messages; the read command marks
' one message read, reloads the messages and broadcasts a status notification. The constructor and
' both handlers log exceptions instead of rethrowing them.
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging

Public Class CallCenterMessagesViewModel
    Inherits ViewModels.Base.BaseViewModel
    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand() As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As ICommand)
            ' Setting the same command again returns early, so no redundant change notification is
            ' raised.
            If Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Private _MessageReadCommand As ICommand
    Public Property MessageReadCommand() As ICommand
        Get
            Return _MessageReadCommand
        End Get
        Set(value As ICommand)
            If Equals(_MessageReadCommand, value) Then Return
            _MessageReadCommand = value
            OnPropertyChanged()
        End Set
    End Property

    Public Sub New()
        Try
            MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)
            MessageReadCommand = New RelayCommand(Of Object)(AddressOf MessageRead)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MainButtonClicked(buttonId As String)
        Try
            ' Lowercasing makes ids such as "Refresh" and "refresh" match the same case; a null id
            ' throws and is logged.
            Select Case buttonId.ToLower
                Case "finished"
                    ServiceReferences.OrdersListRef.CallCenterMessagesVisible = False
                Case "refresh"
                    HttpClient.GetStoreMessagesAtPos()
                Case "send"

            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MessageRead(id As Integer)
        Try
            ' The read call comes before the reload, so the reload is requested only after the
            ' message is marked.
            HttpClient.MessageReadAtPos(id)
            HttpClient.GetStoreMessagesAtPos()
            ' Any recipient registered for this message type on the default messenger receives the
            ' neutral notification.
            WeakReferenceMessenger.Default.Send(New LormeTia.NotificationMessageInfo With {.MessageType = LormeTia.NotificationMessageType.Neutral, .Message = "Message Archived", .Title = "Call Center Message Status"})
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
