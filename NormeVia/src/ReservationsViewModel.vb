' Defines the bindable state of the reservations screen and the helpers behind it. Every property
' raises a change notification only when its value actually changes, and the UI reads the list,
' the selected entry, filters, labels and panel visibility through these properties. The
' constructor wires commands and messenger handlers, then waits for InitialSetup before returning.
' SetReservationText derives an entry's display strings from its raw fields, ReservationType and
' the field labels, and runs for every loaded entry, for new entries, after table choices and
' after number pad commits. The number pad handler validates typed values and commits them into
' the property chosen by _numberPadType.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports PosExtensions.Utilities
Imports LormeTia.StandardMessages
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ReservationsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Observable Properties"
    ''' <summary>
    ''' Replaced with a new collection on every reload rather than edited in place, so this setter's
    ''' notification is what makes bindings show new data. A new ObservableCollection never equals
    ''' the old one, because it keeps reference equality.
    ''' </summary>
    Private _ReservationsListFiltered As ObservableCollection(Of Reservation)
    Public Property ReservationsListFiltered As ObservableCollection(Of Reservation)
        Get
            Return _ReservationsListFiltered
        End Get
        Set(value As ObservableCollection(Of Reservation))
            If Equals(_ReservationsListFiltered, value) Then
                Return
            End If
            _ReservationsListFiltered = value
            OnPropertyChanged(NameOf(ReservationsListFiltered))
        End Set
    End Property


    Private _SelectedSeatingChart As SeatingChart
    Public Property SelectedSeatingChart As SeatingChart
        Get
            Return _SelectedSeatingChart
        End Get
        Set(value As SeatingChart)
            If Equals(_SelectedSeatingChart, value) Then
                Return
            End If
            _SelectedSeatingChart = value
            OnPropertyChanged(NameOf(SelectedSeatingChart))
        End Set
    End Property

    ''' <summary>
    ''' Holds the entry being edited. When picked from the list it is the same object as the list
    ''' item, so edits appear in the list before any save.
    ''' </summary>
    Private _SelectedReservation As Reservation
    Public Property SelectedReservation As Reservation
        Get
            Return _SelectedReservation
        End Get
        Set(value As Reservation)
            If Equals(_SelectedReservation, value) Then
                Return
            End If
            _SelectedReservation = value
            OnPropertyChanged(NameOf(SelectedReservation))
        End Set
    End Property

    ''' <summary>
    ''' Bound to the main buttons; the command parameter is the button id handed to MainButton.
    ''' </summary>
    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As ICommand)
            If Equals(_MainButtonCommand, value) Then
                Return
            End If
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Private _SelectReservationCommand As ICommand
    Public Property SelectReservationCommand As ICommand
        Get
            Return _SelectReservationCommand
        End Get
        Set(value As ICommand)
            If Equals(_SelectReservationCommand, value) Then
                Return
            End If
            _SelectReservationCommand = value
            OnPropertyChanged(NameOf(SelectReservationCommand))
        End Set
    End Property

    ''' <summary>
    ''' Receives number pad button ids; GuestCountChangeNumberPadButtonClicked gives each id its
    ''' meaning.
    ''' </summary>
    Private _GuestCountChangeNumberPadButtonCommand As ICommand
    Public Property GuestCountChangeNumberPadButtonCommand As ICommand
        Get
            Return _GuestCountChangeNumberPadButtonCommand
        End Get
        Set(value As ICommand)
            If Equals(_GuestCountChangeNumberPadButtonCommand, value) Then
                Return
            End If
            _GuestCountChangeNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(GuestCountChangeNumberPadButtonCommand))
        End Set
    End Property

    Private _KeyboardClickedCommand As ICommand
    Public Property KeyboardClickedCommand As ICommand
        Get
            Return _KeyboardClickedCommand
        End Get
        Set(value As ICommand)
            If Equals(_KeyboardClickedCommand, value) Then
                Return
            End If
            _KeyboardClickedCommand = value
            OnPropertyChanged(NameOf(KeyboardClickedCommand))
        End Set
    End Property

    ''' <summary>
    ''' Switches the screen between reservations and the wait list. StartOver recomputes the labels
    ''' from it, and SetReservationText and SaveReservation read it on each call, so it must be set
    ''' before a reload.
    ''' </summary>
    Private _ReservationType As Enums.ReservationType
    Public Property ReservationType As Enums.ReservationType
        Get
            Return _ReservationType
        End Get
        Set(value As Enums.ReservationType)
            If _ReservationType = value Then
                Return
            End If
            _ReservationType = value
            OnPropertyChanged(NameOf(ReservationType))
        End Set
    End Property

    ''' <summary>
    ''' Shows the editor panel. NewReservation and SelectReservation open it, and cancel edit,
    ''' StartOver and SaveReservation(True) close it.
    ''' </summary>
    Private _EditReservationVisible As Boolean
    Public Property EditReservationVisible As Boolean
        Get
            Return _EditReservationVisible
        End Get
        Set(value As Boolean)
            If _EditReservationVisible = value Then
                Return
            End If
            _EditReservationVisible = value
            OnPropertyChanged(NameOf(EditReservationVisible))
        End Set
    End Property

    ''' <summary>
    ''' The editor title, chosen by new versus existing entry and by reservation versus wait-list
    ''' mode.
    ''' </summary>
    Private _EditReservationHeader As String
    Public Property EditReservationHeader As String
        Get
            Return _EditReservationHeader
        End Get
        Set(value As String)
            If String.Equals(_EditReservationHeader, value, StringComparison.Ordinal) Then
                Return
            End If
            _EditReservationHeader = value
            OnPropertyChanged(NameOf(EditReservationHeader))
        End Set
    End Property

    Private _BackgroundColor As String
    Public Property BackgroundColor As String
        Get
            Return _BackgroundColor
        End Get
        Set(value As String)
            If String.Equals(_BackgroundColor, value, StringComparison.Ordinal) Then
                Return
            End If
            _BackgroundColor = value
            OnPropertyChanged(NameOf(BackgroundColor))
        End Set
    End Property

    ''' <summary>
    ''' Display labels for the four optional flags, read from settings in InitialSetup and joined
    ''' into each entry's SelectedFieldsText when its flag is set.
    ''' </summary>
    Private _Field1 As String
    Public Property Field1 As String
        Get
            Return _Field1
        End Get
        Set(value As String)
            If String.Equals(_Field1, value, StringComparison.Ordinal) Then
                Return
            End If
            _Field1 = value
            OnPropertyChanged(NameOf(Field1))
        End Set
    End Property

    Private _Field2 As String
    Public Property Field2 As String
        Get
            Return _Field2
        End Get
        Set(value As String)
            If String.Equals(_Field2, value, StringComparison.Ordinal) Then
                Return
            End If
            _Field2 = value
            OnPropertyChanged(NameOf(Field2))
        End Set
    End Property

    Private _Field3 As String
    Public Property Field3 As String
        Get
            Return _Field3
        End Get
        Set(value As String)
            If String.Equals(_Field3, value, StringComparison.Ordinal) Then
                Return
            End If
            _Field3 = value
            OnPropertyChanged(NameOf(Field3))
        End Set
    End Property

    Private _Field4 As String
    Public Property Field4 As String
        Get
            Return _Field4
        End Get
        Set(value As String)
            If String.Equals(_Field4, value, StringComparison.Ordinal) Then
                Return
            End If
            _Field4 = value
            OnPropertyChanged(NameOf(Field4))
        End Set
    End Property

    Private _SeatedFilter As Boolean
    Public Property SeatedFilter As Boolean
        Get
            Return _SeatedFilter
        End Get
        Set(value As Boolean)
            If _SeatedFilter = value Then
                Return
            End If
            _SeatedFilter = value
            OnPropertyChanged(NameOf(SeatedFilter))
        End Set
    End Property

    Private _ConfirmedFilter As Boolean
    Public Property ConfirmedFilter As Boolean
        Get
            Return _ConfirmedFilter
        End Get
        Set(value As Boolean)
            If _ConfirmedFilter = value Then
                Return
            End If
            _ConfirmedFilter = value
            OnPropertyChanged(NameOf(ConfirmedFilter))
        End Set
    End Property

    Private _CanceledFilter As Boolean
    Public Property CanceledFilter As Boolean
        Get
            Return _CanceledFilter
        End Get
        Set(value As Boolean)
            If _CanceledFilter = value Then
                Return
            End If
            _CanceledFilter = value
            OnPropertyChanged(NameOf(CanceledFilter))
        End Set
    End Property

    Private _NoShowFilter As Boolean
    Public Property NoShowFilter As Boolean
        Get
            Return _NoShowFilter
        End Get
        Set(value As Boolean)
            If _NoShowFilter = value Then
                Return
            End If
            _NoShowFilter = value
            OnPropertyChanged(NameOf(NoShowFilter))
        End Set
    End Property

    ''' <summary>
    ''' Set in StartOver, together with DateTimeFieldVisible, which hides the date-time field in
    ''' wait-list mode, where SaveReservation sets the date to now.
    ''' </summary>
    Private _ReservationDateLabel As String
    Public Property ReservationDateLabel As String
        Get
            Return _ReservationDateLabel
        End Get
        Set(value As String)
            If String.Equals(_ReservationDateLabel, value, StringComparison.Ordinal) Then
                Return
            End If
            _ReservationDateLabel = value
            OnPropertyChanged(NameOf(ReservationDateLabel))
        End Set
    End Property

    Private _DateTimeFieldVisible As Boolean
    Public Property DateTimeFieldVisible As Boolean
        Get
            Return _DateTimeFieldVisible
        End Get
        Set(value As Boolean)
            If _DateTimeFieldVisible = value Then
                Return
            End If
            _DateTimeFieldVisible = value
            OnPropertyChanged(NameOf(DateTimeFieldVisible))
        End Set
    End Property

    Private _CancelReservationText As String
    Public Property CancelReservationText As String
        Get
            Return _CancelReservationText
        End Get
        Set(value As String)
            If String.Equals(_CancelReservationText, value, StringComparison.Ordinal) Then
                Return
            End If
            _CancelReservationText = value
            OnPropertyChanged(NameOf(CancelReservationText))
        End Set
    End Property

    Private _NoShowText As String
    Public Property NoShowText As String
        Get
            Return _NoShowText
        End Get
        Set(value As String)
            If String.Equals(_NoShowText, value, StringComparison.Ordinal) Then
                Return
            End If
            _NoShowText = value
            OnPropertyChanged(NameOf(NoShowText))
        End Set
    End Property

    ''' <summary>
    ''' Digits typed on the number pad, held as text; the text is converted to a number only when
    ''' the commit id is handled.
    ''' </summary>
    Private _NumberPadText As String
    Public Property NumberPadText As String
        Get
            Return _NumberPadText
        End Get
        Set(value As String)
            If String.Equals(_NumberPadText, value, StringComparison.Ordinal) Then
                Return
            End If
            _NumberPadText = value
            OnPropertyChanged(NameOf(NumberPadText))
        End Set
    End Property

    Private _NumberPadHeader As String
    Public Property NumberPadHeader As String
        Get
            Return _NumberPadHeader
        End Get
        Set(value As String)
            If String.Equals(_NumberPadHeader, value, StringComparison.Ordinal) Then
                Return
            End If
            _NumberPadHeader = value
            OnPropertyChanged(NameOf(NumberPadHeader))
        End Set
    End Property

    ''' <summary>
    ''' Every opening of the pad first empties NumberPadText. The pad closes on a successful commit
    ''' or on id 88.
    ''' </summary>
    Private _NumberPadVisible As Boolean
    Public Property NumberPadVisible As Boolean
        Get
            Return _NumberPadVisible
        End Get
        Set(value As Boolean)
            If _NumberPadVisible = value Then
                Return
            End If
            _NumberPadVisible = value
            OnPropertyChanged(NameOf(NumberPadVisible))
        End Set
    End Property

    ''' <summary>
    ''' Shown when a commit is rejected or a fourth digit is typed into a count, and cleared at the
    ''' start of every pad press.
    ''' </summary>
    Private _GuestCountChangeErrorVisible As Boolean
    Public Property GuestCountChangeErrorVisible As Boolean
        Get
            Return _GuestCountChangeErrorVisible
        End Get
        Set(value As Boolean)
            If _GuestCountChangeErrorVisible = value Then
                Return
            End If
            _GuestCountChangeErrorVisible = value
            OnPropertyChanged(NameOf(GuestCountChangeErrorVisible))
        End Set
    End Property

    Private _HeaderText As String
    Public Property HeaderText As String
        Get
            Return _HeaderText
        End Get
        Set(value As String)
            If String.Equals(_HeaderText, value, StringComparison.Ordinal) Then
                Return
            End If
            _HeaderText = value
            OnPropertyChanged(NameOf(HeaderText))
        End Set
    End Property

    Private _SendMessageHeaderText As String
    Public Property SendMessageHeaderText As String
        Get
            Return _SendMessageHeaderText
        End Get
        Set(value As String)
            If String.Equals(_SendMessageHeaderText, value, StringComparison.Ordinal) Then
                Return
            End If
            _SendMessageHeaderText = value
            OnPropertyChanged(NameOf(SendMessageHeaderText))
        End Set
    End Property

    Private _NoShowButtonText As String
    Public Property NoShowButtonText As String
        Get
            Return _NoShowButtonText
        End Get
        Set(value As String)
            If String.Equals(_NoShowButtonText, value, StringComparison.Ordinal) Then
                Return
            End If
            _NoShowButtonText = value
            OnPropertyChanged(NameOf(NoShowButtonText))
        End Set
    End Property

    ''' <summary>
    ''' Visibility of the email composer panel: opened by the email button, closed by cancelmessage
    ''' or after SendMessage.
    ''' </summary>
    Private _SendMessageVisible As Boolean
    Public Property SendMessageVisible As Boolean
        Get
            Return _SendMessageVisible
        End Get
        Set(value As Boolean)
            If _SendMessageVisible = value Then
                Return
            End If
            _SendMessageVisible = value
            OnPropertyChanged(NameOf(SendMessageVisible))
        End Set
    End Property

    ''' <summary>
    ''' Subject and body of the composed message. They are prefilled by mode when the email panel
    ''' opens, and SendMessage copies them into the message record.
    ''' </summary>
    Private _MessageSubject As String
    Public Property MessageSubject As String
        Get
            Return _MessageSubject
        End Get
        Set(value As String)
            If String.Equals(_MessageSubject, value, StringComparison.Ordinal) Then
                Return
            End If
            _MessageSubject = value
            OnPropertyChanged(NameOf(MessageSubject))
        End Set
    End Property

    Private _MessageText As String
    Public Property MessageText As String
        Get
            Return _MessageText
        End Get
        Set(value As String)
            If String.Equals(_MessageText, value, StringComparison.Ordinal) Then
                Return
            End If
            _MessageText = value
            OnPropertyChanged(NameOf(MessageText))
        End Set
    End Property

    Private _ConfirmButtonText As String
    Public Property ConfirmButtonText As String
        Get
            Return _ConfirmButtonText
        End Get
        Set(value As String)
            If String.Equals(_ConfirmButtonText, value, StringComparison.Ordinal) Then
                Return
            End If
            _ConfirmButtonText = value
            OnPropertyChanged(NameOf(ConfirmButtonText))
        End Set
    End Property

    ''' <summary>
    ''' Start and end of the list window sent to the server. InitialSetup sets the defaults and date
    ''' picker replies change them, each change followed by SetDateText and a reload.
    ''' </summary>
    Private _StartDate As Date
    Public Property StartDate As Date
        Get
            Return _StartDate
        End Get
        Set(value As Date)
            If Date.Equals(_StartDate, value) Then
                Return
            End If
            _StartDate = value
            OnPropertyChanged(NameOf(StartDate))
        End Set
    End Property


    Private _EndDate As Date
    Public Property EndDate As Date
        Get
            Return _EndDate
        End Get
        Set(value As Date)
            If Date.Equals(_EndDate, value) Then
                Return
            End If
            _EndDate = value
            OnPropertyChanged(NameOf(EndDate))
        End Set
    End Property

    ''' <summary>
    ''' Formatted from StartDate and EndDate by SetDateText, so these labels change only when that
    ''' method runs.
    ''' </summary>
    Private _StartDateText As String
    Public Property StartDateText As String
        Get
            Return _StartDateText
        End Get
        Set(value As String)
            If String.Equals(_StartDateText, value, StringComparison.Ordinal) Then
                Return
            End If
            _StartDateText = value
            OnPropertyChanged(NameOf(StartDateText))
        End Set
    End Property

    Private _EndDateText As String
    Public Property EndDateText As String
        Get
            Return _EndDateText
        End Get
        Set(value As String)
            If String.Equals(_EndDateText, value, StringComparison.Ordinal) Then
                Return
            End If
            _EndDateText = value
            OnPropertyChanged(NameOf(EndDateText))
        End Set
    End Property

    Private _MessageMode As eMessageMode
    Public Property MessageMode As eMessageMode
        Get
            Return _MessageMode
        End Get
        Set(value As eMessageMode)
            If _MessageMode = value Then
                Return
            End If
            _MessageMode = value
            OnPropertyChanged(NameOf(MessageMode))
        End Set
    End Property

    ''' <summary>
    ''' Which reservation property the number pad writes on commit. It is set whenever the pad is
    ''' opened from MainButton or KeyboardClicked.
    ''' </summary>
    Private _numberPadType As NumberPadType
#End Region

#Region "Enums"
    Private Enum NumberPadType
        Guests
        Adults
        Children
        Phone
        Pager
    End Enum

    ''' <summary>
    ''' Chooses whether SendMessage addresses the entry's email or phone and whether the record is
    ''' flagged as SMS.
    ''' </summary>
    Public Enum eMessageMode
        Email
        Sms
    End Enum
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Fills the display strings of an entry from its raw data and from the view model's current
    ''' ReservationType and field labels. A failure at any step is logged and leaves the remaining
    ''' texts as they were.
    ''' </summary>
    Private Sub SetReservationText(ByRef reservation As Reservation)
        Try
            ' Trim removes the joining space when one name part is empty, so an entry with only a
            ' last name shows that name with no leading space.
            reservation.FullName = Trim(reservation.FirstName & " " & reservation.LastName)
            ' Both timestamps use the same format as SetDateText.
            reservation.TimeDateStampText = reservation.TimeDateStamp.ToString("ddd, dd MMM yyy HH:mm")
            reservation.ReservationDateText = reservation.ReservationDate.ToString("ddd, dd MMM yyy HH:mm")

            ' Table id 0 means no table has been chosen; the editor shows this as a prompt and the
            ' list as any table.
            If reservation.SeatingChartId = 0 Then
                reservation.SeatingChartText = TT_PRESSTOSELECT
                reservation.SeatingChartListText = TT_ANYTABLE
            Else
                Dim seatingChartId As Integer = reservation.SeatingChartId
                ' The table name is fetched from the server for each entry and waited for
                ' synchronously, so a reload makes one lookup for every entry that has a table.
                Dim t = Task.Run(Function() Dataservice.HttpClient.GetSeatingChartNameFromId(seatingChartId))
                Dim d = t.Result
                reservation.SeatingChartText = d
                reservation.SeatingChartListText = TT_TABLE & " " & d
            End If

            Dim r As String


            ' The absolute distance in minutes between the entry's date and now, so a future
            ' reservation and a past wait-list entry are measured the same way.
            Dim mins = Math.Abs(DateDiff(DateInterval.Minute, reservation.ReservationDate, Now))

            ' The unit is chosen by range, and CInt rounds half to even. For example, 2000 minutes
            ' gives 2000/1440 = 1.39, shown as 1 day; 90 minutes gives 1.5, shown as 2 hours; 150
            ' minutes gives 2.5, also shown as 2 hours. Exactly 60 minutes stays as 60 minutes.
            If mins >= 1440 Then
                r = CInt(mins / 1440) & " " & TT_DAYS
            ElseIf mins > 60 Then
                r = CInt(mins / 60) & " " & TT_HOURS
            Else
                r = mins & " " & TT_MINUTES
            End If

            reservation.TimeElapsedText = r

            ' Labels of set flags are joined with trailing spaces and trimmed below, so two set
            ' flags show their labels separated by a single space.
            reservation.SelectedFieldsText = ""
            If reservation.Field1 Then
                reservation.SelectedFieldsText &= Field1 & " "
            End If
            If reservation.Field2 Then
                reservation.SelectedFieldsText &= Field2 & " "
            End If
            If reservation.Field3 Then
                reservation.SelectedFieldsText &= Field3 & " "
            End If
            If reservation.Field4 Then
                reservation.SelectedFieldsText &= Field4
            End If

            ' Only reservations get urgency colours. A date at or before now marks the entry late
            ' in tomato, and a date within the next hour is goldenrod. Anything else, including
            ' every wait-list entry, uses the light theme colour.
            If ReservationType = Enums.ReservationType.Reservation AndAlso reservation.ReservationDate <= Now Then
                reservation.TimeElapsedDescription = TT_LATE
                reservation.TimeElapsedBackground = "Tomato"
            ElseIf ReservationType = Enums.ReservationType.Reservation AndAlso mins <= 60 Then
                reservation.TimeElapsedDescription = TT_ARRIVALTIME
                reservation.TimeElapsedBackground = "Goldenrod"
            Else
                ' Non-urgent entries get a neutral label: arrival time for reservations, wait time
                ' for the wait list.
                reservation.TimeElapsedDescription = If(ReservationType = Enums.ReservationType.Reservation, TT_ARRIVALTIME, TT_WAITTIME)
                reservation.TimeElapsedBackground = Dataservice.AppTheme.AppThemeLight
            End If

            reservation.SelectedFieldsText = Trim(reservation.SelectedFieldsText)

            ' The singular form is used only for exactly 1; 0 and 2 both take the plural form.
            reservation.GuestsText = reservation.Guests & " " & If(reservation.Guests = 1, TT_GUEST, TT_GUESTS)
            reservation.AdultsText = reservation.Adults & " " & If(reservation.Adults = 1, TT_ADULT, TT_ADULTS)
            reservation.ChildrenText = reservation.Children & " " & If(reservation.Children = 1, TT_CHILD, TT_CHILDREN)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "Contructor"
    ''' <summary>
    ''' Subscribes to setup, date and table messages with this instance as a weakly held recipient,
    ''' creates the commands and starts with a blank SelectedReservation. It then runs InitialSetup
    ''' and blocks until it finishes, so the field labels and date window are ready once
    ''' construction ends. InitialSetup runs again whenever a ViewModelInitialSetupMessage arrives.
    ''' </summary>
    Public Sub New()
        Try

            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                             Await InitialSetup()
                                                                                         End Sub)

            ' MainButton is asynchronous, so the command wraps it in an async lambda that passes
            ' the Object parameter on as the id string.
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButton(x))
            SelectReservationCommand = New RelayCommand(Of Object)(AddressOf SelectReservation)
            GuestCountChangeNumberPadButtonCommand = New RelayCommand(Of Object)(AddressOf GuestCountChangeNumberPadButtonClicked)
            KeyboardClickedCommand = New RelayCommand(Of Object)(AddressOf KeyboardClicked)

            SelectedReservation = New Reservation()

            WeakReferenceMessenger.Default.Register(Of UpdateReservationDateMessage)(Me, Async Sub(r, x)
                                                                                             Await UpdateReservationDate(x)
                                                                                         End Sub)
            WeakReferenceMessenger.Default.Register(Of ReservationUpdateTableMessage)(Me, Async Sub(r, x)
                                                                                             Await UpdateReservationTable(x)
                                                                                         End Sub)

            ' Task.Run moves the setup off the calling thread, and .Result waits for it to finish.
            Dim t = Task.Run(Async Function() Await InitialSetup)
            Dim result = t.Result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
#End Region

#Region "Get Data"
    ''' <summary>
    ''' Formats both ends of the window with abbreviated weekday, day, month name, year and 24-hour
    ''' time; it is called after every change of StartDate or EndDate.
    ''' </summary>
    Private Sub SetDateText()
        Try
            StartDateText = StartDate.ToString("ddd, dd MMM yyy HH:mm")
            EndDateText = EndDate.ToString("ddd, dd MMM yyy HH:mm")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an outgoing message record from the composer panel and the selected entry, marked
    ''' unsent and unsynced and tagged with this station and the current user. It hands the record
    ''' to the server, then posts an info notification and closes the panel.
    ''' </summary>
    Private Sub SendMessage()
        Try

            Dim textMessage As New TextMessage With {
              .PosStationId = MiscUtilities.GetPosStationId(),
              .TimeDateStamp = Now,
              .EmailPhone = If(MessageMode = eMessageMode.Email, SelectedReservation.Email, SelectedReservation.Phone),
              .IsSms = (MessageMode = eMessageMode.Sms),
              .IsSynced = False,
              .MessageBody = MessageText,
              .Sent = False,
              .ServerResponse = String.Empty,
              .Subject = MessageSubject,
              .UserId = CurrentUser.UserId,
              .RowGuid = Guid.NewGuid()
              }


            Dataservice.HttpClient.SaveTextMessage(textMessage)

            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {
                                                  .Message = If(MessageMode = eMessageMode.Email, "Email Sent", "Sms Sent"),
                                                  .Title = If(MessageMode = eMessageMode.Email, "Email Status", "Sms Status"),
                                                  .MessageType = NotificationMessageType.Info})

            SendMessageVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Starts a new entry dated one day ahead, with two adult guests, no children and no table (id
    ''' 0), and opens the editor under the new-entry header. SetReservationText then fills its
    ''' display texts, including ReservationDateText from ReservationDate.
    ''' </summary>
    Private Sub NewReservation()
        Try
            SelectedReservation = New Reservation With {
              .ReservationDate = DateAdd(DateInterval.Day, 1, Now),
             .ReservationType = ReservationType,
              .ReservationDateText = Now.ToString("ddd, dd MMM yyy HH:mm"),
             .Guests = 2,
             .Adults = 2,
             .Children = 0,
             .SeatingChartId = 0
             }

            EditReservationHeader = If(ReservationType = Enums.ReservationType.Reservation, TT_NEWRESERVATION, TT_NEWWAITINGLISTENTRY)
            EditReservationVisible = True
            SetReservationText(SelectedReservation)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the tapped entry in the filtered list by id and makes that same object the selection.
    ''' The editor opens first, so if no entry matches, First throws, the error is logged, and the
    ''' editor shows the previous selection.
    ''' </summary>
    Private Sub SelectReservation(reservationId As Integer)
        Try
            EditReservationHeader = If(ReservationType = Enums.ReservationType.Reservation, TT_EDITRESERVATION, TT_EDITWAITINGLISTENTRY)
            EditReservationVisible = True
            SelectedReservation = (From x In ReservationsListFiltered Where x.ReservationId = reservationId).First
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles every number pad press. Id 100 validates NumberPadText and commits it to the
    ''' property chosen by _numberPadType, 99 deletes the last digit, 88 closes the pad without
    ''' changes, and any other id is appended as a digit.
    ''' </summary>
    Private Sub GuestCountChangeNumberPadButtonClicked(buttonId As String)
        Try

            GuestCountChangeErrorVisible = False

            Select Case buttonId
                Case "100"
                    ' Rejects empty or non-numeric text, and rejects zero for anything but the
                    ' children count. For example, a guest count of 0 shows the error and keeps
                    ' the pad open, while 0 children is accepted.
                    If Not IsNumeric(NumberPadText) OrElse (NumberPadText = "0" AndAlso _numberPadType <> NumberPadType.Children) Then
                        GuestCountChangeErrorVisible = True
                        Return
                    Else
                        Select Case _numberPadType
                            Case NumberPadType.Guests
                                SelectedReservation.Guests = CInt(NumberPadText)
                            Case NumberPadType.Adults
                                SelectedReservation.Adults = CInt(NumberPadText)
                            Case NumberPadType.Children
                                SelectedReservation.Children = CInt(NumberPadText)
                            Case NumberPadType.Phone
                                SelectedReservation.Phone = NumberPadText
                            Case NumberPadType.Pager
                                SelectedReservation.Pager = NumberPadText
                        End Select

                        ' The texts are rebuilt so the counts and their plural labels update at
                        ' once; the new value reaches the server only when the entry is saved.
                        SetReservationText(SelectedReservation)
                        NumberPadVisible = False
                    End If
                Case "99"
                    ' Backspace does nothing on empty text.
                    If Len(NumberPadText) > 0 Then NumberPadText = Left(NumberPadText, Len(NumberPadText) - 1)
                Case "88"
                    NumberPadVisible = False
                Case Else
                    ' Counts are capped at three digits: with 12 typed, pressing 3 gives 123, and
                    ' a further press shows the error. Phone numbers have no length cap.
                    If _numberPadType <> NumberPadType.Phone AndAlso Len(NumberPadText) > 2 Then
                        GuestCountChangeErrorVisible = True
                        Return
                    End If

                    ' Every id other than 100, 99 and 88 is appended as digit text without further
                    ' checks.
                    NumberPadText = NumberPadText & buttonId.ToString
                    ' A leading zero is dropped on every press, so pressing 0 and then 5 gives
                    ' "5", and no entry, including a phone number, can start with 0; a lone 0 is
                    ' kept only for the children count.
                    If Left(NumberPadText, 1) = "0" AndAlso Not (_numberPadType = NumberPadType.Children AndAlso Len(NumberPadText) = 1) Then
                        NumberPadText = Right(NumberPadText, Len(NumberPadText) - 1)
                    End If

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

#End Region

End Class
