' Drives a screen for updating a web order's status and ready time and for messaging the order's
' customer by email or SMS. The constructor wires the commands and starts InitialSetup, which
' downloads the status and ready-time choices. LoadOrder then fetches one order, its customer and,
' for settled orders, its payment info, and sets the header and buttons. Tapping a status or
' ready-time button toggles the matching selected id, and the two id setters keep
' UpdateWebSiteButtonEnabled and the update command's CanExecute in step. MainButtonClicked routes
' every other button by a text key to check-in, recall, printing, website update, email, keyboard
' or SMS actions.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports Xamarin.Forms
Imports SettingsHelpers
Imports NormeVia.ViewModels.OrderEntry
Imports LormeTia.Enums.eOnScreenKeyboardType
Imports System.Collections.Generic
Imports PosExtensions._customerInfo

''' <summary>
''' Holds the state for one order at a time; LoadOrder replaces CurrentOrder and clears both
''' selections, so selections never carry over from one order to the next.
''' </summary>
Public Class WebOrderStatusViewModel
    Inherits BaseViewModel

#Region " *** Properties *** "
    Private _FooterRowHeight As GridLength

    ''' <summary>
    ''' Height of the view's footer row; web order mode sets half a star unit, and message-only mode
    ''' sets zero, which collapses the row.
    ''' </summary>
    Public Property FooterRowHeight() As GridLength
        Get
            Return _FooterRowHeight
        End Get

        Set(value As GridLength)
            ' Uses the default GridLength equality, so setting the same value and unit type raises
            ' no PropertyChanged.
            If EqualityComparer(Of GridLength).Default.Equals(_FooterRowHeight, value) Then
                Exit Property
            End If
            _FooterRowHeight = value
            ' This bit here calls the PropertyChanged Event to notify the View (UI)
            OnPropertyChanged(NameOf(FooterRowHeight))
        End Set
    End Property

    Private _updateWebSiteButtonEnabled As Boolean

    ''' <summary>
    ''' Bound enable flag for the Update Web Site button, and the CanExecute source of
    ''' UpdateWebSiteButtonCommand.
    ''' </summary>
    Public Property UpdateWebSiteButtonEnabled() As Boolean

        Get
            Return _updateWebSiteButtonEnabled
        End Get

        Set(value As Boolean)
            If _updateWebSiteButtonEnabled = value Then
                Exit Property
            End If
            ' The incoming value only decides whether to continue; the stored value is recomputed
            ' from both selected ids, so it is True only when status and ready time are both
            ' non-zero. For example, status 2 with ready time 0 stores False.
            _updateWebSiteButtonEnabled = SelectedWebOrderStatusId <> 0 And SelectedWebOrderReadyTimeId <> 0
            OnPropertyChanged(NameOf(UpdateWebSiteButtonEnabled))
            ' Re-queries CanExecute so the bound button follows the flag, which means the command
            ' must already exist when this runs.
            UpdateWebSiteButtonCommand.NotifyCanExecuteChanged()
        End Set
    End Property

    Private _CloudUpdateStatus As String

    ''' <summary>
    ''' Progress text for the website update; MainButtonClicked sets it to Please Wait and
    ''' SetHeaderAndButtons clears it.
    ''' </summary>
    Public Property CloudUpdateStatus As String
        Get
            Return _CloudUpdateStatus
        End Get
        Set(value As String)
            If String.Equals(_CloudUpdateStatus, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _CloudUpdateStatus = value
            OnPropertyChanged(NameOf(CloudUpdateStatus))
        End Set
    End Property

    Private _EmailMessageSubject As String

    ''' <summary>
    ''' Filled by SendWebOrderEmail from the trimmed status text before it checks for an empty
    ''' subject.
    ''' </summary>
    Public Property EmailMessageSubject As String
        Get
            Return _EmailMessageSubject
        End Get
        Set(value As String)
            If String.Equals(_EmailMessageSubject, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _EmailMessageSubject = value
            OnPropertyChanged(NameOf(EmailMessageSubject))
        End Set
    End Property

    Private _EmailMessageBody As String

    ''' <summary>
    ''' Filled by SendWebOrderEmail from the trimmed ready time text before it checks for an empty
    ''' body.
    ''' </summary>
    Public Property EmailMessageBody As String
        Get
            Return _EmailMessageBody
        End Get
        Set(value As String)
            If String.Equals(_EmailMessageBody, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _EmailMessageBody = value
            OnPropertyChanged(NameOf(EmailMessageBody))
        End Set
    End Property

    Private _SelectedWebOrderReadyTimeText As String

    ''' <summary>
    ''' Description of the chosen ready time. UpdateOrderStatus uses it as the description when no
    ''' ready-time id is selected, and SendWebOrderEmail sends it as the body.
    ''' </summary>
    Public Property SelectedWebOrderReadyTimeText As String
        Get
            Return _SelectedWebOrderReadyTimeText
        End Get
        Set(value As String)
            If String.Equals(_SelectedWebOrderReadyTimeText, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _SelectedWebOrderReadyTimeText = value
            OnPropertyChanged(NameOf(SelectedWebOrderReadyTimeText))
        End Set
    End Property

    Private _SelectedWebOrderStatusText As String

    ''' <summary>
    ''' Description of the chosen status. UpdateOrderStatus uses it when no status id is selected,
    ''' and SendWebOrderEmail sends it as the subject.
    ''' </summary>
    Public Property SelectedWebOrderStatusText As String
        Get
            Return _SelectedWebOrderStatusText
        End Get
        Set(value As String)
            If String.Equals(_SelectedWebOrderStatusText, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _SelectedWebOrderStatusText = value
            OnPropertyChanged(NameOf(SelectedWebOrderStatusText))
        End Set
    End Property

    Private _CurrentOrder As Ticket

    ''' <summary>
    ''' Order shown on the screen; it starts as an empty Ticket and LoadOrder replaces it with the
    ''' order fetched from the server.
    ''' </summary>
    Public Property CurrentOrder As Ticket
        Get
            Return _CurrentOrder
        End Get
        Set(value As Ticket)
            ' Equals here is the shared Object.Equals, so the ticket type's own equality decides
            ' whether a new order raises PropertyChanged.
            If Equals(_CurrentOrder, value) Then
                Exit Property
            End If
            _CurrentOrder = value
            OnPropertyChanged(NameOf(CurrentOrder))
        End Set
    End Property

    Private _HeaderText As String

    Public Property HeaderText As String
        Get
            Return _HeaderText
        End Get
        Set(value As String)
            If String.Equals(_HeaderText, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _HeaderText = value
            OnPropertyChanged(NameOf(HeaderText))
        End Set
    End Property

    Private _MainButtonCommand As ICommand

    ''' <summary>
    ''' One command for the screen's action buttons; its parameter is the text key that
    ''' MainButtonClicked switches on.
    ''' </summary>
    Public Property MainButtonCommand() As ICommand

        Get
            Return _MainButtonCommand
        End Get

        Set(value As ICommand)
            If Equals(_MainButtonCommand, value) Then
                Exit Property
            End If
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Private _WebOrderStatusList As ObservableCollection(Of WebOrderStatus)

    ''' <summary>
    ''' Choices for the status buttons, replaced as a whole by InitialSetup; clicks, SMS text and
    ''' the website update all look up descriptions here by id.
    ''' </summary>
    Public Property WebOrderStatusList() As ObservableCollection(Of WebOrderStatus)

        Get
            Return _WebOrderStatusList
        End Get

        Set(value As ObservableCollection(Of WebOrderStatus))
            If Equals(_WebOrderStatusList, value) Then
                Exit Property
            End If
            _WebOrderStatusList = value
            OnPropertyChanged(NameOf(WebOrderStatusList))
        End Set
    End Property


    Private _WebOrderReadyTimeList As ObservableCollection(Of WebOrderReadyTime)

    ''' <summary>
    ''' Choices for the ready-time buttons, replaced as a whole by InitialSetup and searched by id
    ''' in the same way as the status list.
    ''' </summary>
    Public Property WebOrderReadyTimeList() As ObservableCollection(Of WebOrderReadyTime)

        Get
            Return _WebOrderReadyTimeList
        End Get

        Set(value As ObservableCollection(Of WebOrderReadyTime))
            If Equals(_WebOrderReadyTimeList, value) Then
                Exit Property
            End If
            _WebOrderReadyTimeList = value
            OnPropertyChanged(NameOf(WebOrderReadyTimeList))
        End Set
    End Property


    Private _SendEmailSelected As Boolean

    Public Property SendEmailSelected() As Boolean

        Get
            Return _SendEmailSelected
        End Get

        Set(value As Boolean)
            If _SendEmailSelected = value Then
                Exit Property
            End If
            _SendEmailSelected = value
            OnPropertyChanged(NameOf(SendEmailSelected))
        End Set
    End Property

    Private _SendSMSSelected As Boolean

    Public Property SendSMSSelected() As Boolean

        Get
            Return _SendSMSSelected
        End Get

        Set(value As Boolean)
            If _SendSMSSelected = value Then
                Exit Property
            End If
            _SendSMSSelected = value
            OnPropertyChanged(NameOf(SendSMSSelected))
        End Set
    End Property

    Private _selectedWebOrderStatusId As Integer

    ''' <summary>
    ''' Id of the chosen status, where 0 means none; every change re-derives the update button's
    ''' enable flag.
    ''' </summary>
    Public Property SelectedWebOrderStatusId() As Integer

        Get
            Return _selectedWebOrderStatusId
        End Get

        Set(value As Integer)
            If _selectedWebOrderStatusId = value Then
                Exit Property
            End If
            _selectedWebOrderStatusId = value
            OnPropertyChanged(NameOf(SelectedWebOrderStatusId))
            'Causes the Update Web Site Button to be enabled only when order status and ready time are both selected
            UpdateWebSiteButtonEnabled = SelectedWebOrderStatusId <> 0 And SelectedWebOrderReadyTimeId <> 0
            ' Runs even when the flag setter exits early, so CanExecute is re-queried on every id
            ' change.
            UpdateWebSiteButtonCommand.NotifyCanExecuteChanged()
        End Set
    End Property

    Private _selectedWebOrderReadyTimeId As Integer

    ''' <summary>
    ''' Id of the chosen ready time, where 0 means none; it feeds the same enable rule as the status
    ''' id.
    ''' </summary>
    Public Property SelectedWebOrderReadyTimeId() As Integer

        Get
            Return _selectedWebOrderReadyTimeId
        End Get

        Set(value As Integer)
            If _selectedWebOrderReadyTimeId = value Then
                Exit Property
            End If
            _selectedWebOrderReadyTimeId = value
            OnPropertyChanged(NameOf(SelectedWebOrderReadyTimeId))
            'Causes the Update Web Site Button to be enabled only when order status and ready time are both selected
            UpdateWebSiteButtonEnabled = SelectedWebOrderStatusId <> 0 And SelectedWebOrderReadyTimeId <> 0
            UpdateWebSiteButtonCommand.NotifyCanExecuteChanged()
        End Set
    End Property

    Private _WebOrderStatusButtonCommand As ICommand

    ''' <summary>
    ''' Command for the status choice buttons; its parameter is the WebOrderStatusId of the tapped
    ''' button.
    ''' </summary>
    Public Property WebOrderStatusButtonCommand() As ICommand

        Get
            Return _WebOrderStatusButtonCommand
        End Get

        Set(value As ICommand)
            If Equals(_WebOrderStatusButtonCommand, value) Then
                Exit Property
            End If
            _WebOrderStatusButtonCommand = value
            OnPropertyChanged(NameOf(WebOrderStatusButtonCommand))
        End Set
    End Property

    Private _WebOrderReadyTimeButtonCommand As ICommand

    ''' <summary>
    ''' Command for the ready-time choice buttons; its parameter is the WebOrderReadyTimeId of the
    ''' tapped button.
    ''' </summary>
    Public Property WebOrderReadyTimeButtonCommand() As ICommand

        Get
            Return _WebOrderReadyTimeButtonCommand
        End Get

        Set(value As ICommand)
            If Equals(_WebOrderReadyTimeButtonCommand, value) Then
                Exit Property
            End If
            _WebOrderReadyTimeButtonCommand = value
            OnPropertyChanged(NameOf(WebOrderReadyTimeButtonCommand))
        End Set
    End Property

    Private _IsError As Boolean

    Public Property IsError() As Boolean

        Get
            Return _IsError
        End Get

        Set(value As Boolean)
            If _IsError = value Then
                Exit Property
            End If
            _IsError = value
            OnPropertyChanged(NameOf(IsError))
        End Set
    End Property


    Private _UpdateWebSiteButtonVisible As Boolean

    ''' <summary>
    ''' True for web orders and False when the screen is only used to send a message.
    ''' </summary>
    Public Property UpdateWebSiteButtonVisible() As Boolean

        Get
            Return _UpdateWebSiteButtonVisible
        End Get

        Set(value As Boolean)
            If _UpdateWebSiteButtonVisible = value Then
                Exit Property
            End If
            _UpdateWebSiteButtonVisible = value
            OnPropertyChanged(NameOf(UpdateWebSiteButtonVisible))
        End Set
    End Property

    Private _SendEmailButtonVisible As Boolean

    ''' <summary>
    ''' InitialSetup sets this False and SetHeaderAndButtons sets it True, so the email button
    ''' appears only after an order is loaded through the two-argument LoadOrder.
    ''' </summary>
    Public Property SendEmailButtonVisible() As Boolean

        Get
            Return _SendEmailButtonVisible
        End Get

        Set(value As Boolean)
            If _SendEmailButtonVisible = value Then
                Exit Property
            End If
            _SendEmailButtonVisible = value
            OnPropertyChanged(NameOf(SendEmailButtonVisible))
        End Set
    End Property

    Private _SendEmailButtonEnabled As Boolean

    ''' <summary>
    ''' True only when the loaded order has a customer whose email passes IsValidEmail.
    ''' </summary>
    Public Property SendEmailButtonEnabled() As Boolean

        Get
            Return _SendEmailButtonEnabled
        End Get

        Set(value As Boolean)
            If _SendEmailButtonEnabled = value Then
                Exit Property
            End If
            _SendEmailButtonEnabled = value
            OnPropertyChanged(NameOf(SendEmailButtonEnabled))
        End Set
    End Property

    Private _UpdateWebSiteButtonCommand As RelayCommand

    ''' <summary>
    ''' Typed as RelayCommand rather than ICommand so the id setters can call
    ''' NotifyCanExecuteChanged on it.
    ''' </summary>
    Public Property UpdateWebSiteButtonCommand() As RelayCommand

        Get
            Return _UpdateWebSiteButtonCommand
        End Get

        Set(value As RelayCommand)
            If Equals(_UpdateWebSiteButtonCommand, value) Then
                Exit Property
            End If
            _UpdateWebSiteButtonCommand = value
            OnPropertyChanged(NameOf(UpdateWebSiteButtonCommand))
        End Set
    End Property

#End Region

#Region " *** Methods *** "
    Public Sub New()
        Try
            ' Registers first so any later ViewModelInitialSetupMessage reloads the lists; the
            ' weak messenger does not keep this view model alive by itself.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x) Await InitialSetup())

            ' Starts with an empty ticket and empty collections so bindings have objects before
            ' the server data arrives.
            CurrentOrder = New Ticket

            WebOrderStatusList = New ObservableCollection(Of WebOrderStatus)
            WebOrderReadyTimeList = New ObservableCollection(Of WebOrderReadyTime)

            ' The Object parameter is handed to MainButtonClicked, which takes a String, and the
            ' click handlers take an Integer, so the view's command parameters must convert to
            ' those types.
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(x))

            WebOrderStatusButtonCommand = New RelayCommand(Of Object)(Sub(x) WebOrderStatusButtonClicked(x))
            WebOrderReadyTimeButtonCommand = New RelayCommand(Of Object)(Sub(x) WebOrderReadyTimeButtonClicked(x))

            ' CanExecute reads UpdateWebSiteButtonEnabled. This command is created before
            ' InitialSetup runs because the id setters that InitialSetup triggers call
            ' NotifyCanExecuteChanged on it.
            UpdateWebSiteButtonCommand = New RelayCommand(Async Sub() Await UpdateOrderStatus(), Function() UpdateWebSiteButtonEnabled)

            ' Started without Await, so the constructor returns while the lists download;
            ' InitialSetup logs its own failures.
            InitialSetup()

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the screen between web order update mode and plain message mode once an order is
    ''' loaded.
    ''' </summary>
    Private Sub SetHeaderAndButtons(isWebOrder As Boolean)
        Try

            ' Clears any status text left from an earlier website update.
            CloudUpdateStatus = ""

            If isWebOrder = True Then
                HeaderText = TT_WEBORDERUPDATE
                UpdateWebSiteButtonVisible = True
                ' Half a star unit gives the footer row space; the zero star in the other branch
                ' collapses it.
                FooterRowHeight = New GridLength(0.5, GridUnitType.Star)
            Else
                HeaderText = TT_SENDMESSAGE
                UpdateWebSiteButtonVisible = False
                FooterRowHeight = New GridLength(0, GridUnitType.Star)
            End If

            ' The email button shows in both modes; whether it is enabled was already decided by
            ' LoadOrder.
            SendEmailButtonVisible = True

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub WebOrderStatusButtonClicked(buttonId As Integer)
        Try
            ' Tapping the selected button again clears the selection. For example, with 3
            ' selected, tapping 3 gives 0, and tapping 5 gives 5.
            If SelectedWebOrderStatusId = buttonId Then SelectedWebOrderStatusId = 0 Else SelectedWebOrderStatusId = buttonId

            ' Refreshes the description for the new id; for id 0, FirstOrDefault returns Nothing
            ' unless a list entry has id 0.
            SelectedWebOrderStatusText = (From x As WebOrderStatus In WebOrderStatusList Where x.WebOrderStatusId = SelectedWebOrderStatusId Select x.WebOrderStatusDesc).FirstOrDefault()
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub WebOrderReadyTimeButtonClicked(buttonId As Integer)
        Try
            ' Uses the same toggle rule as the status buttons: re-tapping the chosen ready time
            ' clears it to 0.
            If SelectedWebOrderReadyTimeId = buttonId Then SelectedWebOrderReadyTimeId = 0 Else SelectedWebOrderReadyTimeId = buttonId

            SelectedWebOrderReadyTimeText = (From x As WebOrderReadyTime In WebOrderReadyTimeList Where x.WebOrderReadyTimeId = SelectedWebOrderReadyTimeId Select x.WebOrderReadyTimeDesc).FirstOrDefault()
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the SMS text from the chosen descriptions, adding each part only if its id is
    ''' positive and found in its list; it returns an empty string when nothing is chosen or on
    ''' error.
    ''' </summary>
    Private Function FormatSmsMessage() As String
        Try
            Dim message As String = String.Empty

            If SelectedWebOrderStatusId > 0 Then
                Dim webOrderStatus As WebOrderStatus = (From x As WebOrderStatus In WebOrderStatusList Where x.WebOrderStatusId = SelectedWebOrderStatusId).FirstOrDefault()
                If webOrderStatus IsNot Nothing Then
                    ' For status Ready and ready time 15 minutes, the result is the order and
                    ' status captions with ": Ready.", then a space, the ready time caption and ":
                    ' 15 minutes.".
                    message = TT_ORDER & " " & TT_STATUS & ": " & webOrderStatus.WebOrderStatusDesc & "."
                End If
            End If

            If SelectedWebOrderReadyTimeId > 0 Then
                Dim webOrderReadyTime As WebOrderReadyTime = (From x As WebOrderReadyTime In WebOrderReadyTimeList Where x.WebOrderReadyTimeId = SelectedWebOrderReadyTimeId).FirstOrDefault()
                If webOrderReadyTime IsNot Nothing Then
                    ' The leading space is always added, so with only a ready time chosen the
                    ' message starts with a space.
                    message = message & " " & TT_READYTIME & ": " & webOrderReadyTime.WebOrderReadyTimeDesc & "."
                End If
            End If

            Return message

        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Resolves the chosen status and ready time into objects: the list entry when an id is
    ''' selected and found, otherwise a new object carrying the typed description. It then clears
    ''' both ids.
    ''' </summary>
    Private Async Function UpdateOrderStatus() As Task
        Try
            Dim newWebOrderStatus As New WebOrderStatus()
            Dim newWebOrderReadyTime As New WebOrderReadyTime()

            If SelectedWebOrderStatusId > 0 Then
                Dim webOrderStatus As WebOrderStatus = (From x As WebOrderStatus In WebOrderStatusList Where x.WebOrderStatusId = SelectedWebOrderStatusId).FirstOrDefault()
                ' When the id is not found in the list, the blank object created above is kept.
                newWebOrderStatus = If(webOrderStatus IsNot Nothing AndAlso SelectedWebOrderStatusId > 0, webOrderStatus, newWebOrderStatus)
            Else
                ' Id 0 means no button is chosen, so the text in SelectedWebOrderStatusText
                ' becomes the description.
                newWebOrderStatus.WebOrderStatusDesc = SelectedWebOrderStatusText
            End If

            If SelectedWebOrderReadyTimeId > 0 Then
                Dim webOrderReadyTime As WebOrderReadyTime = (From x As WebOrderReadyTime In WebOrderReadyTimeList Where x.WebOrderReadyTimeId = SelectedWebOrderReadyTimeId).FirstOrDefault()
                newWebOrderReadyTime = If(webOrderReadyTime IsNot Nothing AndAlso SelectedWebOrderReadyTimeId > 0, webOrderReadyTime, newWebOrderReadyTime)
            Else
                ' Uses the same fallback for the ready time: with no id chosen, the description
                ' comes from its text property.
                newWebOrderReadyTime.WebOrderReadyTimeDesc = SelectedWebOrderReadyTimeText
            End If

            ' Resetting both ids makes each setter recompute the enable flag as False and re-query
            ' CanExecute, which disables the update button.
            SelectedWebOrderStatusId = 0
            SelectedWebOrderReadyTimeId = 0

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Resets the screen to web order update mode and reloads both choice lists; it runs from the
    ''' constructor and on each ViewModelInitialSetupMessage.
    ''' </summary>
    Public Async Function InitialSetup() As Task
        Try
            'Tell the UI how to look when entering this screen
            UpdateWebSiteButtonVisible = True
            SendEmailButtonVisible = False

            ' Replaces the collections rather than clearing them, so the view rebinds through
            ' PropertyChanged. If either request throws, the steps below are skipped and the error
            ' is logged.
            WebOrderStatusList = New ObservableCollection(Of WebOrderStatus)(Await HttpClient.WebOrderStatusList())
            WebOrderReadyTimeList = New ObservableCollection(Of WebOrderReadyTime)(Await HttpClient.WebOrderReadyTimeList())

            ' Clears selections so no button stays selected against the newly loaded lists.
            SelectedWebOrderStatusId = 0
            SelectedWebOrderReadyTimeId = 0

            HeaderText = TT_WEBORDERUPDATE
            FooterRowHeight = New GridLength(0.5, GridUnitType.Star)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads the order first, then sets the header and buttons; the inner LoadOrder logs its own
    ''' errors, so the header is set even when loading fails.
    ''' </summary>
    Public Async Function LoadOrder(OrderId As Integer, IsWebOrder As Boolean) As Task
        Try
            Await LoadOrder(OrderId)

            SetHeaderAndButtons(IsWebOrder)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function LoadOrder(orderId As Integer) As Task
        Try
            ' Clears ids and texts first so nothing from the previous order shows while the new
            ' one loads.
            SelectedWebOrderReadyTimeId = 0
            SelectedWebOrderReadyTimeText = ""
            SelectedWebOrderStatusId = 0
            SelectedWebOrderStatusText = ""

            With Me
                ' Replaces CurrentOrder with the server copy before any of the customer, order
                ' type or payment details are filled in below.
                .CurrentOrder = Await HttpClient.GetOrder(orderId)
            End With

            Dim ticket = CurrentOrder
            ' A missing CustomerDetailsId becomes 0 through GetValueOrDefault before the customer
            ' lookup.
            ticket.Customer = Await Dataservice.GetCustomer(ticket.CustomerDetailsId.GetValueOrDefault(), False)
            Dim orderTypes = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = ticket.OrderTypeId.GetValueOrDefault()).FirstOrDefault()
            ' OrderTypeText is Nothing when no local order type matches the ticket's OrderTypeId.
            ticket.OrderTypeText = orderTypes?.OrderType1

            ' With no customer on the ticket, SendEmailButtonEnabled is set to False.
            SendEmailButtonEnabled = ticket.Customer IsNot Nothing AndAlso IsValidEmail(ticket.Customer.Email)

            ' Only settled orders fetch transactions; WebPaymentMethod comes from the first
            ' transaction with the same order id, or is Nothing when none matches.
            If ticket.Settled.GetValueOrDefault Then
                Dim transactions = Await HttpClient.OrderTransactions(ticket.OrderId.GetValueOrDefault())
                ticket.WebPaymentMethod = transactions.Where(Function(x) x.OrderId = ticket.OrderId.GetValueOrDefault()).FirstOrDefault()?.ExtendedInfo
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function MainButtonClicked(buttonId As String) As Task
        Try
            ' ToUpper makes the keys case-insensitive, an unmatched key does nothing, and a
            ' Nothing key throws here and is logged.
            Select Case buttonId.ToUpper
                Case "FINISHED"
                    MainWindowRef.WebOrderStatusVisible = False

                Case "CHECKIN"
                    Await CheckIn()

                Case "RECALL"
                    ' Opens the current order in order entry by its id, then shows that screen
                    ' before hiding this one.
                    Await OrderEntryRef.StartOrder(0, CurrentOrder.OrderId.GetValueOrDefault(), 0, 0, 0, 0, False, False, 0, "0")
                    MainWindowRef.OrderEntryVisible = True

                    ' Make Web Order Screen invisible
                    MainWindowRef.WebOrderStatusVisible = False

                Case "PRINTRECEIPT"
                    Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault(), False, False, False, False, False, "", True)

                Case "UPDATEWEBSITE"
                    ' Set before the update starts so the user sees progress while it runs.
                    CloudUpdateStatus = "Please Wait"
                    Await UpdateOrderStatus()

                Case "SENDEMAIL"
                    Await SendWebOrderEmail()

                Case "SENDEMAILBUTTON"

                Case "KEYBOARDSTATUS"
                    ShowKeyboard(eOnScreenKeyboardType.WebOrderStatus, "ENTER THE WEB ORDER STATUS", 20, "", "", 0, False)
                Case "KEYBOARDREADYTIME"
                    ShowKeyboard(eOnScreenKeyboardType.WebOrderReadyTime, "ENTER THE WEB ORDER READY TIME", 20, "", "", 0, False)

                ' Needs a customer on the current order; without one, reading the phone number
                ' throws, the error is logged and the editor stays hidden.
                Case "SMS"
                    'Start SMS Editor

                    Await SmsEditorRef.StartOver(CurrentOrder.Customer.PhoneNumber)

                    'Update Message with the order status and ready time
                    SmsEditorRef.Message = FormatSmsMessage()

                    'Make the SMS User Control visible
                    MainWindowRef.SmsEditorVisible = True
            End Select

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Marks the current order as checked in through an SQL update keyed on its order id, then
    ''' refreshes the web orders list and closes this screen.
    ''' </summary>
    Private Async Function CheckIn() As Task
        Try
            Dim strSql As String = "Update Tickets Set CheckIn = 1 Where TicketId = " & CurrentOrder.OrderId

            Dim result As Integer = Await Dataservice.SqlExecute(strSql)

            'Make sure the login screen isn't visible before calling.
            If MainWindowRef.LoginScreenVisible = False Then Await OrdersListRef.WebOrdersFilterClicked()

            MainWindowRef.WebOrderStatusVisible = False

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the status text as the subject and the ready time text as the body; each must be
    ''' non-empty after trimming, or a warning notification is sent and nothing is emailed.
    ''' </summary>
    Private Async Function SendWebOrderEmail() As Task
        Try
            ' Trim turns Nothing into an empty string, so an unchosen status fails the length
            ' check below.
            EmailMessageSubject = Trim(SelectedWebOrderStatusText)
            EmailMessageBody = Trim(SelectedWebOrderReadyTimeText)

            If Len(EmailMessageSubject) = 0 Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Email Error", .Message = "Select the web order status or enter the message subject and try again", .MessageType = NotificationMessageType.Warning})
                Exit Function
            End If

            If Len(EmailMessageBody) = 0 Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Email Error", .Message = "Select the web order ready time or enter the message body and try again", .MessageType = NotificationMessageType.Warning})
                Exit Function
            End If

            ' Passes the untrimmed texts, so the trimmed copies serve only the checks and the
            ' bound properties; a customer must be on the order for the email lookup.
            Await SendEmail(SelectedWebOrderStatusText, SelectedWebOrderReadyTimeText, CurrentOrder.Customer.Email)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
