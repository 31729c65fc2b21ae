' Holds the screen's setup and its user actions. InitialSetup loads the four field labels and a
' default date window, and StartOver switches the screen between reservations and the wait list
' and then reloads. The save and update methods write the selected reservation to the server
' before reloading through GetReservations. MainButton dispatches every button id, and for date
' and table pickers it sends messenger requests whose answers return as
' UpdateReservationDateMessage and ReservationUpdateTableMessage. Each method logs its exceptions
' instead of rethrowing them.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ReservationsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Get Settings"
    ''' <summary>
    ''' Returns False after logging if any setting read or date step throws. On success the field
    ''' labels are in place before any entry text is built, because SetReservationText copies them
    ''' into SelectedFieldsText.
    ''' </summary>
    Private Async Function InitialSetup() As Task(Of Boolean)
        Try

            Field1 = Await GetStringSetting("ReservationsField1")
            Field2 = Await GetStringSetting("ReservationsField2")
            Field3 = Await GetStringSetting("ReservationsField3")
            Field4 = Await GetStringSetting("ReservationsField4")

            ' The default window runs from midnight today to the last millisecond of the day seven
            ' days ahead. For example, setup at 14:30 gives 00:00:00 today through 23:59:59.999 a
            ' week later, which covers eight calendar days.
            Dim t = DateAdd(DateInterval.Day, 7, Now)
            EndDate = New Date(Year(t), Month(t), Day(t), 23, 59, 59, 999)
            StartDate = New Date(Year(Now), Month(Now), Day(Now))
            SetDateText()
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
#End Region

#Region "Commands"
#Region "Set Up Start Over"
    ''' <summary>
    ''' Every label that differs between reservations and the wait list is set from ReservationType
    ''' before the reload. This matters because SetReservationText also reads ReservationType while
    ''' the list is rebuilt.
    ''' </summary>
    Public Async Function StartOver(reservationsStartOverMessage As ReservationsStartOverMessage) As Task
        Try
            ReservationType = reservationsStartOverMessage.ReservationType
            SelectedSeatingChart = reservationsStartOverMessage.SelectedSeatingChart
            ReservationDateLabel = If(ReservationType = Enums.ReservationType.Reservation, TT_RESERVATIONDATE, TT_TIMEARRIVED)
            DateTimeFieldVisible = (ReservationType = Enums.ReservationType.Reservation)
            CancelReservationText = If(ReservationType = Enums.ReservationType.Reservation, TT_CANCELRESERVATION, TT_REMOVEFROMLIST)
            NoShowText = If(ReservationType = Enums.ReservationType.Reservation, TT_NOSHOW, TT_WALKEDOUT)
            HeaderText = If(ReservationType = Enums.ReservationType.Reservation, TT_RESERVATIONS, TT_WAITINGLIST)
            NoShowButtonText = If(ReservationType = Enums.ReservationType.Reservation, TT_NOSHOW, TT_WALKEDOUT)
            ConfirmButtonText = If(ReservationType = Enums.ReservationType.Reservation, TT_CONFIRM, TT_CHECKIN)
            ' Closes any open editor and clears the canceled, seated and confirmed filters before
            ' the reload below.
            EditReservationVisible = False
            CanceledFilter = False
            SeatedFilter = False
            ConfirmedFilter = False


            Await GetReservations()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


#Region "Save"

    ''' <summary>
    ''' Persists SelectedReservation and reloads the list. With hideEditor True (the save button)
    ''' the editor closes afterwards; with False it stays open, so status toggles are saved without
    ''' leaving the entry.
    ''' </summary>
    Private Async Function SaveReservation(hideEditor As Boolean) As Task
        Try
            ' Id 0 marks an entry not yet saved, so only new entries get their creation stamp here
            ' and existing ones keep theirs.
            If SelectedReservation.ReservationId = 0 Then SelectedReservation.TimeDateStamp = Now
            ' If both name parts are empty or only spaces, the first name gets a placeholder, so
            ' the saved entry has a non-blank FullName after the reload.
            If Len(Trim(SelectedReservation.FirstName)) = 0 AndAlso Len(Trim(SelectedReservation.LastName)) = 0 Then SelectedReservation.FirstName = TT_ENTERNAME
            SelectedReservation.LastUpdated = Now
            SelectedReservation.ReservationType = ReservationType
            If ReservationType = Enums.ReservationType.WaitList Then
                'This ensures that the wait list entries are the current date and time
                SelectedReservation.ReservationDate = Now
            End If

            Await HttpClient.SaveReservation(SelectedReservation)

            Await GetReservations()
            EditReservationVisible = Not hideEditor

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles the reply from the date picker requested in MainButton. The mode says whether the
    ''' picked date is the start of the list window, its end, or the selected entry's own date.
    ''' </summary>
    Private Async Function UpdateReservationDate(updateReservationDateMessage As UpdateReservationDateMessage) As Task
        Try
            Select Case updateReservationDateMessage.ReservationDateMode
                Case Enums.ReservationDateMode.Start
                    StartDate = updateReservationDateMessage.ReservationDate
                    SetDateText()
                    Await GetReservations()
                Case Enums.ReservationDateMode.End
                    EndDate = updateReservationDateMessage.ReservationDate
                    SetDateText()
                    Await GetReservations()
                ' For an unsaved entry (Id 0) the date changes only in memory and is written when
                ' the user saves. An existing entry (Id above 0) is saved and the list is reloaded
                ' at once.
                Case Enums.ReservationDateMode.Reservation

                    SelectedReservation.ReservationDate = updateReservationDateMessage.ReservationDate
                    If SelectedReservation.ReservationId = 0 Then SelectedReservation.TimeDateStamp = Now
                    If SelectedReservation.ReservationId > 0 Then

                        Await HttpClient.SaveReservation(SelectedReservation)

                        Await GetReservations()
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    ''' <summary>
    ''' Applies the table chosen in the picker and refreshes the entry's table texts first, so the
    ''' open editor shows the choice even for an unsaved entry. Existing entries are saved and
    ''' reloaded straight away.
    ''' </summary>
    Private Async Function UpdateReservationTable(reservationUpdateTableMessage As ReservationUpdateTableMessage) As Task
        Try
            SelectedReservation.SeatingChartId = reservationUpdateTableMessage.SeatingChartId
            If SelectedReservation.ReservationId = 0 Then SelectedReservation.TimeDateStamp = Now
            SetReservationText(SelectedReservation)
            If SelectedReservation.ReservationId > 0 Then

                Await HttpClient.SaveReservation(SelectedReservation)

                Await GetReservations()
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

#Region "User Actions"
    ''' <summary>
    ''' The id is compared in lower case. Unknown ids fall through without action, and errors,
    ''' including a null id, are logged.
    ''' </summary>
    Private Async Function MainButton(id As String) As Task
        Try
            Select Case id.ToLower
                Case "new"
                    NewReservation()
                Case "refresh"
                    Await GetReservations()
                Case "deleteconfirm"
                Case "cancel"
                Case "canceledit"
                    ' Points the editor at a fresh blank entry. Changes already made to a listed
                    ' entry's object stay in memory until the next reload replaces the list.
                    SelectedReservation = New Reservation
                    EditReservationVisible = False
                Case "save"
                    Await SaveReservation(True)
                Case "selectdate"
                    ' Date and table selection are delegated over the weak-reference messenger,
                    ' and the replies arrive through the handlers registered in the constructor.
                    WeakReferenceMessenger.Default.Send(New ReservationDateSelectMessage With {.ReservationDateMode = Enums.ReservationDateMode.Reservation})
                Case "startdate"
                    WeakReferenceMessenger.Default.Send(New ReservationDateSelectMessage With {.ReservationDateMode = Enums.ReservationDateMode.Start})
                Case "enddate"
                    WeakReferenceMessenger.Default.Send(New ReservationDateSelectMessage With {.ReservationDateMode = Enums.ReservationDateMode.End})
                Case "selecttable"
                    WeakReferenceMessenger.Default.Send(New ReservationSelectTableMessage())
                Case "field1"
                    SelectedReservation.Field1 = Not SelectedReservation.Field1
                Case "field2"
                    SelectedReservation.Field2 = Not SelectedReservation.Field2
                Case "field3"
                    SelectedReservation.Field3 = Not SelectedReservation.Field3
                Case "field4"
                    SelectedReservation.Field4 = Not SelectedReservation.Field4
                ' Each filter button clears the other three and toggles its own. Pressing the
                ' active filter again therefore turns every filter off, and the reload shows the
                ' full list.
                Case "canceledfilter"
                    SeatedFilter = False
                    ConfirmedFilter = False
                    NoShowFilter = False
                    CanceledFilter = Not CanceledFilter
                    Await GetReservations()
                Case "seatedfilter"
                    CanceledFilter = False
                    ConfirmedFilter = False
                    NoShowFilter = False
                    SeatedFilter = Not SeatedFilter
                    Await GetReservations()
                Case "confirmedfilter"
                    CanceledFilter = False
                    SeatedFilter = False
                    NoShowFilter = False
                    ConfirmedFilter = Not ConfirmedFilter
                    Await GetReservations()
                Case "noshowfilter"
                    CanceledFilter = False
                    SeatedFilter = False
                    ConfirmedFilter = False
                    NoShowFilter = Not NoShowFilter
                    Await GetReservations()
                ' For a count, the header names the field and _numberPadType tells the pad handler
                ' which property to write on commit.
                Case "guests"
                    NumberPadText = ""
                    _numberPadType = NumberPadType.Guests
                    NumberPadHeader = TT_ENTERTHENUMBEROFGUESTS
                    NumberPadVisible = True
                Case "adults"
                    NumberPadText = ""
                    _numberPadType = NumberPadType.Adults
                    NumberPadHeader = TT_ENTERTHENUMBEROFADULTS
                    NumberPadVisible = True
                Case "children"
                    NumberPadText = ""
                    _numberPadType = NumberPadType.Children
                    NumberPadHeader = TT_ENTERTHENUMBEROFCHILDREN
                    NumberPadVisible = True
                ' Email is composed in this view model's own panel and sent by the sendmessage
                ' button; the subject and body are prefilled according to reservation or wait-list
                ' mode.
                Case "email"
                    MessageMode = eMessageMode.Email
                    SendMessageHeaderText = TT_SENDEMAIL
                    MessageSubject = If(ReservationType = Enums.ReservationType.Reservation, TT_YOURRESERVATION, TT_YOURTABLE)
                    MessageText = If(ReservationType = Enums.ReservationType.Reservation, TT_PLEASEREPLYTOCONFIRMYOURRESERVATION, TT_YOURTABLEISREADY)
                    SendMessageVisible = True
                Case "sms"
                    ' SMS goes through the shared SMS editor instead. The editor is first reset
                    ' with the entry's phone number and then given the mode's default message.
                    Await ServiceReferences.SmsEditorRef.StartOver(SelectedReservation.Phone)
                    ServiceReferences.SmsEditorRef.Message = If(ReservationType = Enums.ReservationType.Reservation, TT_PLEASEREPLYTOCONFIRMYOURRESERVATION, TT_YOURTABLEISREADY)
                    ServiceReferences.MainWindowRef.SmsEditorVisible = True
                Case "sendmessage"
                    SendMessage()
                Case "cancelmessage"
                    SendMessageVisible = False
                ' Status buttons toggle their flag and save with the editor left open, so pressing
                ' the same button again undoes the change.
                Case "cancelreservation"
                    SelectedReservation.Canceled = Not SelectedReservation.Canceled
                    Await SaveReservation(False)
                    Await GetReservations()
                Case "noshow"
                    SelectedReservation.NoShow = Not SelectedReservation.NoShow
                    Await SaveReservation(False)
                    Await GetReservations()
                Case "confirmreservation"
                    SelectedReservation.Confirmed = Not SelectedReservation.Confirmed
                    ' The confirmation time is stamped only when confirming; unconfirming leaves
                    ' the earlier stamp in place.
                    If SelectedReservation.Confirmed Then SelectedReservation.ConfirmedDateTime = Now
                    Await SaveReservation(False)
                    Await GetReservations()
                Case Else
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region
#End Region


End Class
