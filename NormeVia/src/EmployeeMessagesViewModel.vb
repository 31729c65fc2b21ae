' This view model runs an employee messaging screen: it loads the current user's messages and a
' list of recipients, and switches three overlay panels (read, compose, delete confirmation)
' through boolean visibility properties. Most commands take a message ID and first make that
' message the ActiveMessage, while MainButtonCommand dispatches on a string key sent by the view's
' buttons. ActiveMessage is the shared state that read, reply, delete and send all work on, so
' compose and reply replace it with a fresh EmployeeMessage before the subject and body setters
' fill it. StartOver resets the panels, rebuilds the recipients and then fetches the messages.
' Each Sub and Function catches and logs its own exceptions, and only SendMail rethrows.
Imports System.Windows.Input
Imports PosExtensions
Imports LormeTia
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging

Partial Public Class EmployeeMessagesViewModel
    Inherits ViewModels.Base.BaseViewModel
#Region "Properties"

    ''' <summary>
    ''' Shows the read-message panel. Like every property here, the setter returns early when the
    ''' value is unchanged, so PropertyChanged fires only on a real change.
    ''' </summary>
    Private _MessageReadVisible As Boolean
    Public Property MessageReadVisible As Boolean
        Get
            Return _MessageReadVisible
        End Get
        Set
            If _MessageReadVisible = Value Then
                Return
            End If
            _MessageReadVisible = Value
            OnPropertyChanged(NameOf(MessageReadVisible))
        End Set
    End Property

    ''' <summary>
    ''' Shows the compose panel. COMPOSE and reply turn it on; cancel, send, GetMessages and
    ''' StartOver turn it off.
    ''' </summary>
    Private _MessageComposeVisible As Boolean
    Public Property MessageComposeVisible As Boolean
        Get
            Return _MessageComposeVisible
        End Get
        Set
            If _MessageComposeVisible = Value Then
                Return
            End If
            _MessageComposeVisible = Value
            OnPropertyChanged(NameOf(MessageComposeVisible))
        End Set
    End Property

    ''' <summary>
    ''' Shows the delete confirmation panel. DeleteMessageCommand and READMESSAGEDELETE turn it on;
    ''' CANCELDELETE, CONFIRMDELETE, compose and reply turn it off. StartOver and GetMessages leave
    ''' it unchanged.
    ''' </summary>
    Private _MessageDeleteVisible As Boolean
    Public Property MessageDeleteVisible As Boolean
        Get
            Return _MessageDeleteVisible
        End Get
        Set
            If _MessageDeleteVisible = Value Then
                Return
            End If
            _MessageDeleteVisible = Value
            OnPropertyChanged(NameOf(MessageDeleteVisible))
        End Set
    End Property


    ''' <summary>
    ''' The Ordinal comparison treats a change in letter case alone as a change, so it still raises
    ''' a notification.
    ''' </summary>
    Private _ComposeMessageHeader As String
    Public Property ComposeMessageHeader As String
        Get
            Return _ComposeMessageHeader
        End Get
        Set
            If String.Equals(_ComposeMessageHeader, Value, StringComparison.Ordinal) Then
                Return
            End If
            _ComposeMessageHeader = Value
            OnPropertyChanged(NameOf(ComposeMessageHeader))
        End Set
    End Property

    ''' <summary>
    ''' Only GetMessages sets this, from the count of loaded messages.
    ''' </summary>
    Private _InboxHeader As String
    Public Property InboxHeader As String
        Get
            Return _InboxHeader
        End Get
        Set
            If String.Equals(_InboxHeader, Value, StringComparison.Ordinal) Then
                Return
            End If
            _InboxHeader = Value
            OnPropertyChanged(NameOf(InboxHeader))
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 means SendMail sends to every entry in Recipients. StartOver and COMPOSE reset
    ''' it to 0, and a reply sets it to the original sender.
    ''' </summary>
    Private _SelectedRecipientID As Integer
    Public Property SelectedRecipientID As Integer
        Get
            Return _SelectedRecipientID
        End Get
        Set
            If _SelectedRecipientID = Value Then
                Return
            End If
            _SelectedRecipientID = Value
            OnPropertyChanged(NameOf(SelectedRecipientID))
        End Set
    End Property
#End Region

#Region "Commands"

    ''' <summary>
    ''' All five command properties are assigned once in the constructor. Their equality check
    ''' compares command instances.
    ''' </summary>
    Private _ReadMessageCommand As ICommand
    Public Property ReadMessageCommand As ICommand
        Get
            Return _ReadMessageCommand
        End Get
        Set
            If Object.Equals(_ReadMessageCommand, Value) Then
                Return
            End If
            _ReadMessageCommand = Value
            OnPropertyChanged(NameOf(ReadMessageCommand))
        End Set
    End Property

    Private _ReplyMessageCommand As ICommand
    Public Property ReplyMessageCommand As ICommand
        Get
            Return _ReplyMessageCommand
        End Get
        Set
            If Object.Equals(_ReplyMessageCommand, Value) Then
                Return
            End If
            _ReplyMessageCommand = Value
            OnPropertyChanged(NameOf(ReplyMessageCommand))
        End Set
    End Property

    Private _DeleteMessageCommand As ICommand
    Public Property DeleteMessageCommand As ICommand
        Get
            Return _DeleteMessageCommand
        End Get
        Set
            If Object.Equals(_DeleteMessageCommand, Value) Then
                Return
            End If
            _DeleteMessageCommand = Value
            OnPropertyChanged(NameOf(DeleteMessageCommand))
        End Set
    End Property

    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set
            If Object.Equals(_MainButtonCommand, Value) Then
                Return
            End If
            _MainButtonCommand = Value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Private _RecipientSelectedCommand As ICommand
    Public Property RecipientSelectedCommand As ICommand
        Get
            Return _RecipientSelectedCommand
        End Get
        Set
            If Object.Equals(_RecipientSelectedCommand, Value) Then
                Return
            End If
            _RecipientSelectedCommand = Value
            OnPropertyChanged(NameOf(RecipientSelectedCommand))
        End Set
    End Property

#End Region

    ''' <summary>
    ''' This is a plain List, so adding or removing items raises no notification. GetMessages
    ''' assigns a new list so that the setter sees a different reference and notifies the view.
    ''' </summary>
    Private _MessagesList As List(Of EmployeeMessage)
    Public Property MessagesList As List(Of EmployeeMessage)
        Get
            Return _MessagesList
        End Get
        Set
            If Object.Equals(_MessagesList, Value) Then
                Return
            End If
            _MessagesList = Value
            OnPropertyChanged(NameOf(MessagesList))
        End Set
    End Property

    ''' <summary>
    ''' This becomes Nothing when SetActiveMessage finds no matching ID. Later member access then
    ''' throws, and the calling method's Catch logs the exception.
    ''' </summary>
    Private _ActiveMessage As EmployeeMessage
    Public Property ActiveMessage As EmployeeMessage
        Get
            Return _ActiveMessage
        End Get
        Set
            If Object.Equals(_ActiveMessage, Value) Then
                Return
            End If
            _ActiveMessage = Value
            OnPropertyChanged(NameOf(ActiveMessage))
        End Set
    End Property

    ''' <summary>
    ''' The entry at index 0 is always the placeholder with UserId 0 that GetRecipients inserts.
    ''' </summary>
    Private _Recipients As List(Of User)
    Public Property Recipients As List(Of User)
        Get
            Return _Recipients
        End Get
        Set
            If Object.Equals(_Recipients, Value) Then
                Return
            End If
            _Recipients = Value
            OnPropertyChanged(NameOf(Recipients))
        End Set
    End Property

    Public Sub New()
        Try
            ' *** Initialize any collections etc... ***
            ActiveMessage = New EmployeeMessage
            MessagesList = New List(Of EmployeeMessage)

            ' *** Setup Relay Commands ***
            ReadMessageCommand = New RelayCommand(Of Object)(Async Sub(x) Await ReadMessageButtonClicked(CInt(x)))
            ' The CommandParameter arrives as Object and is converted with CInt or CStr inside the
            ' lambda, before the target method's Try block runs. The Async Sub lambdas run
            ' fire-and-forget, so the command does not wait for them.
            ReplyMessageCommand = New RelayCommand(Of Object)(Async Sub(x) Await ReplyMessageButtonClicked(CInt(x)))
            ' Delete and recipient selection are synchronous, so they need no Async lambda.
            DeleteMessageCommand = New RelayCommand(Of Object)(Sub(x) DeleteMessageButtonClicked(CInt(x)))
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(CStr(x)))
            RecipientSelectedCommand = New RelayCommand(Of Object)(Sub(x) RecipientSelected(CInt(x)))

            ' *** Initialize view visibility properties to false ***
            MessageDeleteVisible = False
            MessageComposeVisible = False
            MessageReadVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Only selects the message and shows the confirmation panel. The actual deletion happens on
    ''' CONFIRMDELETE in MainButtonClicked, which uses whatever ActiveMessage holds at that time.
    ''' </summary>
    Private Sub DeleteMessageButtonClicked(messageId As Integer)
        Try
            SetActiveMessage(messageId)
            MessageDeleteVisible = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' FirstOrDefault returns Nothing when no ID matches. When IDs are duplicated, the first one in
    ''' list order wins.
    ''' </summary>
    Private Sub SetActiveMessage(messageID As Integer)
        Try
            ActiveMessage = (From x In MessagesList Where x.MessageID = messageID).FirstOrDefault
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub RecipientSelected(userId As Integer)
        Try
            SelectedRecipientID = userId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the recipient list from Dataservice.Users, leaving out the current user and sorting
    ''' by first name, then puts a UserId 0 entry at the front. Example: users Ann(4), Bob(9) and
    ''' current user Cy(2) give [TT_EVERYONE(0), Ann(4), Bob(9)].
    ''' </summary>
    Public Sub GetRecipients()
        Try
            _Recipients = New List(Of User)


            ' The query result replaces the empty list from the line above. Writing to the backing
            ' field raises no notification until the explicit call below.
            _Recipients = (From x In Dataservice.Users Where x.UserId <> CurrentUser.UserId Order By x.FirstName).ToList

            Dim user As New User
            user.UserId = 0
            user.NameFirstLastInitial = TT_EVERYONE
            ' Inserting after the sort keeps the everyone entry first, whatever the names are.
            ' SendMail relies on its UserId 0 to skip it during a broadcast.
            _Recipients.Insert(0, user)

            ' *** Must explicitly send notification because the backing field was set above ***
            OnPropertyChanged(NameOf(Recipients))

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes into the current ActiveMessage, so compose must already have replaced it. If
    ''' ActiveMessage is Nothing, the exception is only logged.
    ''' </summary>
    Public Sub SetMessageSubject(MessageSubject As String)
        Try
            ActiveMessage.MessageSubject = MessageSubject
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same contract as SetMessageSubject, for the body text.
    ''' </summary>
    Public Sub SetMessageBody(MessageText As String)
        Try
            ActiveMessage.MessageText = MessageText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recipients are built before the messages are fetched. The reply header lookup and the
    ''' SendMail broadcast both read Recipients.
    ''' </summary>
    Public Async Function StartOver() As Task
        Try
            ' *** Set initial view visibility ***
            MessageComposeVisible = False
            MessageReadVisible = False

            ' *** Populate the recipients ***
            GetRecipients()

            ' *** Fetch all messages ***
            Await GetMessages()

            ' *** Always reset the recipient selection to 'EVERYONE' (0) ***
            SelectedRecipientID = 0

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the list with the server result for the current user. The previous list is cleared
    ''' first, so anything still holding it sees it empty.
    ''' </summary>
    Private Async Function GetMessages() As Task
        Try
            MessagesList.Clear()
            ' Wrapping the result in a new List gives a new reference, so the setter's equality
            ' check fails and the view is notified.
            MessagesList = New List(Of EmployeeMessage)(Await HttpClient.EmployeeMessagesList(CurrentUser.UserId, False))

            ' A count of 1 gives "1 " & TT_MESSAGE. Any other count, including 0, uses the plural,
            ' for example "3 " & TT_MESSAGES.
            InboxHeader = If(MessagesList.Count = 1, "1 " & TT_MESSAGE, MessagesList.Count & " " & TT_MESSAGES)

            ' *** Update view visibility ***
            MessageComposeVisible = False
            ' The delete panel is not hidden here. CONFIRMDELETE hides it itself after the reload.
            MessageReadVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Marks the message read before showing it. MessageRead catches its own errors, so the panel
    ''' is still shown even if that step fails, for example when no message matched.
    ''' </summary>
    Private Async Function ReadMessageButtonClicked(messageId As Integer) As Task
        Try
            SetActiveMessage(messageId)

            Await MessageRead()

            ' *** Update View ***
            MessageReadVisible = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Acts only on unread messages, so opening an already-read message writes nothing. The
    ''' database is updated first, then the matching in-memory entries.
    ''' </summary>
    Private Async Function MessageRead() As Task
        Try
            If ActiveMessage.MessageRead = False Then
                ' The ID is numeric, so it is concatenated without quotes.
                Dim sql = "Update Messages Set MessageRead = 1 Where MessageID = " & ActiveMessage.MessageID
                Await Dataservice.SqlExecute(sql)

                ' Matching by MessageID rather than by reference also updates every list entry
                ' that has the same ID. It also replaces each entry's IconPathData with a fixed
                ' path geometry string.
                For Each msg In MessagesList
                    If msg.MessageID = ActiveMessage.MessageID Then
                        msg.MessageRead = True
                        msg.IconPathData = "F1 M 15.144,22.4067L 4.37467,13.7427L 4.376,13.7427L 4.152,13.5627L 4.152,12.6866C 4.152,11.9907 4.716,11.4266 5.412,11.4266L 24.852,11.4266C 25.548,11.4266 26.112,11.9907 26.112,12.6866L 26.112,13.5627L 25.8893,13.7427M 30.168,12.2307C 30.144,11.9186 29.988,11.6187 29.724,11.4026L 15.912,0.278687C 15.684,0.0933228 15.408,0 15.1333,0C 14.8587,0 14.5867,0.0933228 14.364,0.278687L 0.54,11.4026C 0.264,11.6187 0.12,11.9307 0.084,12.2427C 0.036,12.4227 0,12.6027 0,12.7947L 0,13.7427L 0,25.5267C 0,25.7307 0.048,25.9227 0.096,26.1147L 6.18,21.5547C 6.552,21.2787 7.092,21.3506 7.368,21.7347C 7.644,22.1067 7.572,22.6467 7.2,22.9227L 1.248,27.3747C 1.476,27.4706 1.74,27.5306 2.004,27.5306L 28.26,27.5306C 28.524,27.5306 28.788,27.4706 29.016,27.3747L 23.0627,22.9227C 22.692,22.6467 22.62,22.1067 22.8947,21.7347C 23.184,21.3627 23.712,21.2787 24.084,21.5547L 30.168,26.1147C 30.216,25.9227 30.264,25.7307 30.264,25.5267L 30.264,13.7427L 30.264,12.7947C 30.264,12.6027 30.228,12.4106 30.168,12.2307 Z "
                    End If
                Next
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Marks the original message read, then builds the reply. The sender ID and subject must be
    ''' captured before ActiveMessage is replaced below, or they would be lost.
    ''' </summary>
    Private Async Function ReplyMessageButtonClicked(messageId As Integer) As Task
        Try
            SetActiveMessage(messageId)


            Await MessageRead()

            Dim recipientId As Integer = ActiveMessage.SenderID

            ' Example: subject "Hours" becomes "RE: Hours". Replying to that reply gives "RE: RE:
            ' Hours".
            Dim subject As String = "RE: " & ActiveMessage.MessageSubject

            ActiveMessage = New EmployeeMessage
            ActiveMessage.RecipientID = recipientId
            ActiveMessage.MessageSubject = subject

            ' Setting the selection makes SendMail address the original sender instead of
            ' everyone.
            SelectedRecipientID = recipientId
            ' *** Update View ***
            WeakReferenceMessenger.Default.Send(New MessengerEmployeeMessages With {.MessageType = eMessengerEmployeeMessages.CancelAllPopups})
            ' Looks up the sender's display name in Recipients. If the sender is not in the list
            ' (GetRecipients leaves out the current user), DefaultIfEmpty supplies "Recipient".
            ComposeMessageHeader = "REPLY TO " & (From x In Recipients Where x.UserId = recipientId Select x.NameFirstLastInitial).DefaultIfEmpty("Recipient").FirstOrDefault
            MessageComposeVisible = True
            MessageDeleteVisible = False
            MessageReadVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Dispatches on the button key from the view. Unknown keys match no Case and do nothing.
    ''' </summary>
    Private Async Function MainButtonClicked(buttonId As String) As Task
        Try
            Select Case buttonId
                Case "REFRESH"
                    Await GetMessages()
                Case "COMPOSE"
                    ComposeMessageHeader = TT_NEWMESSAGE
                    SelectedRecipientID = 0
                    WeakReferenceMessenger.Default.Send(New MessengerEmployeeMessages With {.MessageType = eMessengerEmployeeMessages.CancelAllPopups})
                    ' Starts the compose flow with a blank message, so no subject or body carries
                    ' over from the message last read or deleted.
                    ActiveMessage = New EmployeeMessage
                    MessageComposeVisible = True
                    MessageDeleteVisible = False
                    MessageReadVisible = False
                Case "FINISHED"
                    ' Hides the whole messages screen through the main window reference. The state
                    ' in this view model is left as it is.
                    ServiceReferences.MainWindowRef.EmployeeMessagesVisible = False

                    '*** SUBVIEW EVENTS ***
                    '***DELETE A MESSAGE DIALOG***
                Case "CANCELDELETE"
                    MessageDeleteVisible = False
                Case "CONFIRMDELETE"
                    ' Deletes the message chosen by DeleteMessageButtonClicked, or the one open in
                    ' the read panel, then reloads the list.
                    Dim sql As String = "Delete From Messages Where MessageID = " & ActiveMessage.MessageID
                    Await Dataservice.SqlExecute(sql)
                    Await GetMessages()
                    MessageDeleteVisible = False
                    '** COMPOSE  A MESSAGE DIALOG ***
                Case "CANCELCOMPOSE"
                    MessageComposeVisible = False

                Case "SENDMAIL"
                    ' SendMail rethrows on failure. The exception then skips the next line and
                    ' lands in this method's Catch, so the compose panel stays open.
                    Await SendMail()
                    MessageComposeVisible = False

                Case "KBMESSAGESUBJECT"
                    ' The subject and text keyboards pass the existing value in different argument
                    ' positions, the fourth and the fifth.
                    ShowKeyboard(Enums.eOnScreenKeyboardType.eMessageSubject, "ENTER THE SUBJECT", 20, ActiveMessage.MessageSubject, "", 0, False)

                Case "KBMESSAGETEXT"
                    ShowKeyboard(Enums.eOnScreenKeyboardType.eMessageText, "ENTER THE MESSAGE", 255, "", ActiveMessage.MessageText, 0, False)
                    ' *** READ A MESSAGE DIALOG ***
                Case "READMESSAGEFINISHED"
                    MessageReadVisible = False

                Case "READMESSAGEREPLY"
                    ' Reuses the reply path with the ID of the message being read;
                    ' SetActiveMessage then finds it again in MessagesList.
                    Await ReplyMessageButtonClicked(ActiveMessage.MessageID)

                Case "READMESSAGEDELETE"
                    ' ActiveMessage is left unchanged, so a following CONFIRMDELETE deletes the
                    ' message that is open in the read panel.
                    MessageDeleteVisible = True

            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' The local message variable refers to the same object as ActiveMessage. Assigning SenderID
    ''' and RecipientID through it sets the values that the SQL below reads from ActiveMessage.
    ''' Subject and text go through CleanSpecialChars before they are quoted, the timestamp comes
    ''' from the database's GetDate() and MessageRead starts at 0.
    ''' </summary>
    Private Async Function SendMail() As Task
        Try
            Dim message As EmployeeMessage = ActiveMessage
            message.SenderID = CurrentUser.UserId

            ' *** If the selected recipient id = 0 it means send to all people ***
            If SelectedRecipientID = 0 Then
                ' A broadcast inserts one row per real recipient and skips the UserId 0
                ' placeholder. Example: [everyone(0), Ann(4), Bob(9)] gives two inserts, with
                ' RecipientId 4 and then 9. This relies on GetRecipients having filled
                ' _Recipients.
                For Each user In _Recipients
                    If Not user.UserId = 0 Then
                        message.RecipientID = user.UserId
                        Dim sql As String = String.Empty
                        sql = "Insert Into Messages (TimeDateStamp,SenderId,RecipientId,MessageSubject,MessageText,MessageRead) Values("
                        sql = sql & "GetDate(), "
                        sql = sql & ActiveMessage.SenderID.ToString & ", "
                        sql = sql & ActiveMessage.RecipientID.ToString & ", '"
                        sql = sql & PosExtensions.Utilities.MiscUtilities.CleanSpecialChars(ActiveMessage.MessageSubject) & "', '"
                        sql = sql & PosExtensions.Utilities.MiscUtilities.CleanSpecialChars(ActiveMessage.MessageText) & "', "
                        sql = sql & "0"
                        sql = sql & ")"
                        Await Dataservice.SqlExecute(sql)
                    End If
                Next
            Else
                ' A single recipient gets exactly one inserted row.
                message.RecipientID = SelectedRecipientID
                Dim sql As String = String.Empty
                sql = "Insert Into Messages (TimeDateStamp,SenderId,RecipientId,MessageSubject,MessageText,MessageRead) Values("
                sql = sql & "GetDate(), "
                sql = sql & ActiveMessage.SenderID.ToString & ", "
                sql = sql & ActiveMessage.RecipientID.ToString & ", '"
                sql = sql & PosExtensions.Utilities.MiscUtilities.CleanSpecialChars(ActiveMessage.MessageSubject) & "', '"
                sql = sql & PosExtensions.Utilities.MiscUtilities.CleanSpecialChars(ActiveMessage.MessageText) & "', "
                sql = sql & "0"
                sql = sql & ")"
                Await Dataservice.SqlExecute(sql)
            End If

            ' The success notice is sent only after every insert has completed. If a broadcast
            ' insert fails, the rows already inserted stay in place.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                           .Title = "Message Status",
                           .Message = "Message Sent Successfully",
                           .MessageType = NotificationMessageType.Info})

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The failure notice also uses the Info type. Throw then passes the original exception
            ' on to MainButtonClicked, so that method skips hiding the compose panel.
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                           .Title = "Message Status",
                           .Message = "Message Not Sent",
                           .MessageType = NotificationMessageType.Info})
            Throw
        End Try
    End Function

End Class
