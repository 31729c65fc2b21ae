' Backs a touch date-and-time picker in which the month, day, hour, minute and AM/PM commands each
' store one part and then call CalculateDateTime, which rebuilds SelectedDateTimeValue and its
' display text from the backing fields. The year is never picked by a button:
' GetYearFromSelectedMonth derives it so that the chosen month and day land on or after today's
' date and within about a year. StartOver records which screen opened the picker and sets the
' captions for it. MainButtonClicked then hides the picker, starts the order now, or passes the
' value on through UpdateOrder according to that caller.
Imports System.Globalization
Imports System.Windows.Input

Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.SharedObjects
Imports LormeTia
Imports SettingsHelpers
Public Class DateTimeSelectionViewModel
    Inherits ViewModels.Base.BaseViewModel

#Region "Initial Setup"
    Public Sub New()
        Try
            ' Each handler takes an Integer while the command passes Object, so Visual Basic
            ' converts the command parameter, such as a string "3", to Integer when the command
            ' runs.
            MonthButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MonthButtonClicked)
            DayOfMonthButtonClickedCommand = New RelayCommand(Of Object)(AddressOf DayOfMonthButtonClicked)

            HourButtonClickedCommand = New RelayCommand(Of Object)(AddressOf HourButtonClicked)
            MinuteButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MinuteButtonClicked)
            AMPMButtonClickedCommand = New RelayCommand(Of Object)(AddressOf ampmButtonClicked)
            ' MainButtonClicked takes a String, so its command parameter is converted to String in
            ' the same way.
            MainButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MainButtonClicked)

            ' Fields are set directly, so no change notifications fire until CalculateDateTime
            ' assigns the combined value. Hour comes from Now as 0–23 and is stored as a 12-hour
            ' button value with SelectedAMPM, so for example 15 becomes 3 PM.
            _SelectedMonth = Now.Month
            _SelectedDayOfMonth = Now.Day
            ' This runs after the day is assigned, so today in this month yields the current year.
            _SelectedYear = GetYearFromSelectedMonth()
            Dim CurrentHour As Integer = Now.Hour
            ' Midnight (0) gives 12 with AM and noon (12) gives 12 with PM, so the stored hour is
            ' always 1 to 12 here.
            _SelectedHour = If(CurrentHour Mod 12 = 0, 12, CurrentHour Mod 12)
            ' 0 marks AM and 1 marks PM, matching the only value that CalculateDateTime checks.
            _SelectedAMPM = If(CurrentHour >= 12, 1, 0)
            _SelectedMinute = Now.Minute
            ' Builds SelectedDateTimeValue and SelectedDateTimeText from the fields just set, so
            ' those two raise their change notifications once the constructor finishes.
            CalculateDateTime()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records the opening screen in CallingFunction, which UpdateOrder later reads to choose where
    ''' the value goes. The selected date parts are not reset, so the picker reopens on its last
    ''' selection. A value outside the four cases changes only CallingFunction and leaves the
    ''' previous captions in place.
    ''' </summary>
    Public Sub StartOver(dateTimeSelectionCallingFunction As DateTimeSelectionCallingFunction)
        Try
            CallingFunction = dateTimeSelectionCallingFunction
            Select Case dateTimeSelectionCallingFunction
                Case DateTimeSelectionCallingFunction.HoldOrder
                    HeaderText = TT_SETORDERSTARTTIME
                    UpdateButtonText = TT_UPDATEORDER
                Case DateTimeSelectionCallingFunction.Reservation
                    HeaderText = TT_SETRESERVATIONDATE
                    UpdateButtonText = TT_UPDATERESERVATION
                Case DateTimeSelectionCallingFunction.ReservationsEndDate
                    HeaderText = TT_RESERVATIONSENDDATE
                    UpdateButtonText = TT_UPDATE
                Case DateTimeSelectionCallingFunction.ReservationsStartDate

                    HeaderText = TT_RESERVATIONSSTARTDATE
                    UpdateButtonText = TT_UPDATE
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


#End Region
#Region "Observable Properties"
    Private _CallingFunction As DateTimeSelectionCallingFunction
    Public Property CallingFunction() As DateTimeSelectionCallingFunction
        Get
            Return _CallingFunction
        End Get
        Set(ByVal value As DateTimeSelectionCallingFunction)
            If _CallingFunction = value Then Return
            _CallingFunction = value
            OnPropertyChanged(NameOf(CallingFunction))
        End Set
    End Property

    ''' <summary>
    ''' Set only from GetYearFromSelectedMonth, never directly by a button.
    ''' </summary>
    Private _SelectedYear As Integer
    Public Property SelectedYear() As Integer
        Get
            Return _SelectedYear
        End Get
        Set(ByVal value As Integer)
            If _SelectedYear = value Then Return
            _SelectedYear = value
            OnPropertyChanged(NameOf(SelectedYear))
        End Set
    End Property


    Private _SelectedMonth As Integer

    Public Property SelectedMonth() As Integer
        Get
            Return _SelectedMonth
        End Get
        Set(ByVal value As Integer)
            If _SelectedMonth = value Then Return
            _SelectedMonth = value
            OnPropertyChanged(NameOf(SelectedMonth))
        End Set
    End Property


    ''' <summary>
    ''' Holds the tapped day unchanged, even when the selected month is shorter.
    ''' </summary>
    Private _SelectedDayOfMonth As Integer
    Public Property SelectedDayOfMonth() As Integer
        Get
            Return _SelectedDayOfMonth
        End Get
        Set(ByVal value As Integer)
            If _SelectedDayOfMonth = value Then Return
            _SelectedDayOfMonth = value
            OnPropertyChanged(NameOf(SelectedDayOfMonth))
        End Set
    End Property


    ''' <summary>
    ''' Kept in 12-hour form, 1 to 12, as the constructor stores it, and read together with
    ''' SelectedAMPM.
    ''' </summary>
    Private _SelectedHour As Integer
    Public Property SelectedHour() As Integer
        Get
            Return _SelectedHour
        End Get
        Set(ByVal value As Integer)
            If _SelectedHour = value Then Return
            _SelectedHour = value
            OnPropertyChanged(NameOf(SelectedHour))
        End Set
    End Property


    Private _SelectedMinute As Integer
    Public Property SelectedMinute() As Integer
        Get
            Return _SelectedMinute
        End Get
        Set(ByVal value As Integer)
            If _SelectedMinute = value Then Return
            _SelectedMinute = value
            OnPropertyChanged(NameOf(SelectedMinute))
        End Set
    End Property


    Private _MonthButtonClickedCommand As ICommand
    Public Property MonthButtonClickedCommand() As ICommand
        Get
            Return _MonthButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MonthButtonClickedCommand, value) Then Return
            _MonthButtonClickedCommand = value
            OnPropertyChanged(NameOf(MonthButtonClickedCommand))
        End Set
    End Property


    Private _DayOfMonthButtonClickedCommand As ICommand
    Public Property DayOfMonthButtonClickedCommand() As ICommand
        Get
            Return _DayOfMonthButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DayOfMonthButtonClickedCommand, value) Then Return
            _DayOfMonthButtonClickedCommand = value
            OnPropertyChanged(NameOf(DayOfMonthButtonClickedCommand))
        End Set
    End Property


    Private _HourButtonClickedCommand As ICommand
    Public Property HourButtonClickedCommand() As ICommand
        Get
            Return _HourButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_HourButtonClickedCommand, value) Then Return
            _HourButtonClickedCommand = value
            OnPropertyChanged(NameOf(HourButtonClickedCommand))
        End Set
    End Property


    Private _MinuteButtonClickedCommand As ICommand
    Public Property MinuteButtonClickedCommand() As ICommand
        Get
            Return _MinuteButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MinuteButtonClickedCommand, value) Then Return
            _MinuteButtonClickedCommand = value
            OnPropertyChanged(NameOf(MinuteButtonClickedCommand))
        End Set
    End Property


    Private _AMPMButtonClickedCommand As ICommand
    Public Property AMPMButtonClickedCommand() As ICommand
        Get
            Return _AMPMButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_AMPMButtonClickedCommand, value) Then Return
            _AMPMButtonClickedCommand = value
            OnPropertyChanged(NameOf(AMPMButtonClickedCommand))
        End Set
    End Property

    ''' <summary>
    ''' 0 for AM and 1 for PM; CalculateDateTime treats any value other than 1 as AM.
    ''' </summary>
    Private _SelectedAMPM As Integer
    Public Property SelectedAMPM() As Integer
        Get
            Return _SelectedAMPM
        End Get
        Set(ByVal value As Integer)
            If _SelectedAMPM = value Then Return
            _SelectedAMPM = value
            OnPropertyChanged(NameOf(SelectedAMPM))
        End Set
    End Property


    Private _MainButtonClickedCommand As ICommand
    Public Property MainButtonClickedCommand() As ICommand
        Get
            Return _MainButtonClickedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MainButtonClickedCommand, value) Then Return
            _MainButtonClickedCommand = value
            OnPropertyChanged(NameOf(MainButtonClickedCommand))
        End Set
    End Property


    ''' <summary>
    ''' The combined result of all the picker parts, rebuilt by CalculateDateTime after every
    ''' change; this is the value that UpdateOrder passes on.
    ''' </summary>
    Private _SelectedDateTimeValue As Date
    Public Property SelectedDateTimeValue() As Date
        Get
            Return _SelectedDateTimeValue
        End Get
        Set(ByVal value As Date)
            If Date.Equals(_SelectedDateTimeValue, value) Then Return
            _SelectedDateTimeValue = value
            OnPropertyChanged(NameOf(SelectedDateTimeValue))
        End Set
    End Property


    ''' <summary>
    ''' Abbreviated weekday, day without a leading zero and abbreviated month, then 12-hour time in
    ''' invariant culture, so 15:07 shows as "3:07 PM".
    ''' </summary>
    Private _SelectedDateTimeText As String
    Public Property SelectedDateTimeText() As String
        Get
            Return _SelectedDateTimeText
        End Get
        Set(ByVal value As String)
            If String.Equals(_SelectedDateTimeText, value, StringComparison.Ordinal) Then Return
            _SelectedDateTimeText = value
            OnPropertyChanged(NameOf(SelectedDateTimeText))
        End Set
    End Property


    Private _HeaderText As String
    Public Property HeaderText() As String
        Get
            Return _HeaderText
        End Get
        Set(ByVal value As String)
            If String.Equals(_HeaderText, value, StringComparison.Ordinal) Then Return
            _HeaderText = value
            OnPropertyChanged(NameOf(HeaderText))
        End Set
    End Property

    Private _UpdateButtonText As String
    Public Property UpdateButtonText() As String
        Get
            Return _UpdateButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_UpdateButtonText, value, StringComparison.Ordinal) Then Return
            _UpdateButtonText = value
            OnPropertyChanged(NameOf(UpdateButtonText))
        End Set
    End Property

#End Region



#Region "Click Commands"

    ''' <summary>
    ''' The month must be stored before the year is recomputed, because GetYearFromSelectedMonth
    ''' reads _SelectedMonth. The stored day is kept, so choosing 31 and then a 30-day month builds
    ''' the 30th.
    ''' </summary>
    Private Sub MonthButtonClicked(MonthID As Integer)
        Try
            SelectedMonth = MonthID
            SelectedYear = GetYearFromSelectedMonth()
            CalculateDateTime()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The year is not recomputed here, so it stays as the constructor or the last month click
    ''' derived it, even when the new day falls before today in the current month.
    ''' </summary>
    Private Sub DayOfMonthButtonClicked(DayOfMonthID As Integer)
        Try
            SelectedDayOfMonth = DayOfMonthID
            CalculateDateTime()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' HourID is the 12-hour button value; CalculateDateTime applies SelectedAMPM to turn it into 0
    ''' to 23.
    ''' </summary>
    Private Sub HourButtonClicked(HourID As Integer)
        Try
            SelectedHour = HourID
            CalculateDateTime()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MinuteButtonClicked(MinuteID As Integer)
        Try
            SelectedMinute = MinuteID
            CalculateDateTime()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switching between AM and PM keeps the hour button value, so a 3 becomes 15 under PM and 3
    ''' again under AM.
    ''' </summary>
    Private Sub ampmButtonClicked(AMPMID As Integer)
        Try
            SelectedAMPM = AMPMID
            CalculateDateTime()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ButtonId is matched exactly and case-sensitively, and any other id does nothing. CANCEL
    ''' hides the picker without sending a value. STARTNOW passes False and the current time to
    ''' SetDelayOrderDateTime before hiding. UPDATEORDER leaves the hiding to UpdateOrder.
    ''' </summary>
    Private Sub MainButtonClicked(ButtonId As String)
        Try
            Select Case ButtonId
                Case "CANCEL"
                    ServiceReferences.MainWindowRef().DateTimeSelectionVisible = False
                Case "STARTNOW"
                    ServiceReferences.OrderEntryRef().SetDelayOrderDateTime(False, Now())
                    ServiceReferences.MainWindowRef().DateTimeSelectionVisible = False
                Case "UPDATEORDER"
                    UpdateOrder()
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the 12-hour hour and the AM/PM flag to 0 to 23, clamps the day, and builds the
    ''' value with seconds set to zero.
    ''' </summary>
    Private Sub CalculateDateTime()
        Try
            Dim NewHour As Integer = _SelectedHour
            If SelectedAMPM = 1 Then
                NewHour = NewHour + 12
            End If
            ' These two checks must run in this order: 12 AM gives 12 and then 0, 12 PM gives 24
            ' and then 12, and 3 PM gives 15 and passes both. Checking 24 first would turn noon
            ' into 12 and then into 0.
            If NewHour = 12 Then NewHour = 0
            If NewHour = 24 Then NewHour = 12
            ' A day past the end of the month, such as 31 in a 30-day month, is built as the last
            ' day of that month. The chosen day is kept, so a later month click can still use it.
            Dim NewDay As Integer = Math.Min(_SelectedDayOfMonth, Date.DaysInMonth(_SelectedYear, _SelectedMonth))
            ' If the Date constructor throws, for example on a minute outside 0 to 59, the
            ' exception is logged and the previous value and text stay as they were.
            Dim NewDateTime As Date = New Date(_SelectedYear, _SelectedMonth, NewDay, NewHour, _SelectedMinute, 0, 0)
            SelectedDateTimeValue = NewDateTime
            SelectedDateTimeText = SelectedDateTimeValue.ToString("ddd d MMM", CultureInfo.InvariantCulture) + " " + SelectedDateTimeValue.ToString("h:mm tt", CultureInfo.InvariantCulture)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the constructor and after every month click. A month
    ''' before the current one rolls to next year, and the current month rolls only if the day is
    ''' before today. In October, March gives next year and December gives this year.
    ''' </summary>
    Private Function GetYearFromSelectedMonth() As Integer
        Try
            ' Every branch below reassigns the year, so this starting value is only a default.
            Dim CalculatedYear As Integer = Now.Year()
            If Now.Month = _SelectedMonth Then ' *************  this is the same month as now
                ' The >= makes today itself count as this year. Time of day is not compared, so a
                ' time earlier than now on today's date still gives this year.
                If _SelectedDayOfMonth >= Now.Day Then
                    CalculatedYear = Now.Year
                Else
                    CalculatedYear = Now.Year + 1
                End If
            ElseIf Now.Month > _SelectedMonth Then 'next year
                CalculatedYear = Now.Year + 1
            Else
                CalculatedYear = Now.Year
            End If
            Return CalculatedYear
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the current year is returned, so the callers still get a year they can
            ' build a date from.
            Return Now.Year()
        End Try
    End Function

    ''' <summary>
    ''' Sends SelectedDateTimeValue to the screen named by CallingFunction, which is read through
    ''' ServiceReferences.DateTimeSelectionRef(). HoldOrder goes to order entry with True. Each of
    ''' the three reservation cases sends a new UpdateReservationDateMessage, whose
    ''' ReservationDateMode tells the recipients which date to change.
    ''' </summary>
    Private Sub UpdateOrder()
        Try
            If ServiceReferences.DateTimeSelectionRef().CallingFunction = DateTimeSelectionCallingFunction.HoldOrder Then
                ServiceReferences.OrderEntryRef().SetDelayOrderDateTime(True, SelectedDateTimeValue)
            ElseIf ServiceReferences.DateTimeSelectionRef().CallingFunction = DateTimeSelectionCallingFunction.Reservation Then
                Dim message As New LormeTia.StandardMessages.UpdateReservationDateMessage()
                message.ReservationDateMode = ReservationDateMode.ReservationDate
                message.ReservationDate = SelectedDateTimeValue
                ' WeakReferenceMessenger.Default delivers the message to each recipient registered
                ' for this message type; if none is registered, the send has no effect.
                WeakReferenceMessenger.Default.Send(message)
            ElseIf ServiceReferences.DateTimeSelectionRef().CallingFunction = DateTimeSelectionCallingFunction.ReservationsStartDate Then
                Dim message As New LormeTia.StandardMessages.UpdateReservationDateMessage()
                message.ReservationDateMode = ReservationDateMode.ReservationStartDate
                message.ReservationDate = SelectedDateTimeValue
                WeakReferenceMessenger.Default.Send(message)
            ElseIf ServiceReferences.DateTimeSelectionRef().CallingFunction = DateTimeSelectionCallingFunction.ReservationsEndDate Then
                Dim message As New LormeTia.StandardMessages.UpdateReservationDateMessage()
                message.ReservationDateMode = ReservationDateMode.ReservationEndDate
                message.ReservationDate = SelectedDateTimeValue
                WeakReferenceMessenger.Default.Send(message)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' This sits outside the Try, so the picker is hidden even when a branch throws and the
        ' error is logged.
        ServiceReferences.MainWindowRef().DateTimeSelectionVisible = False
    End Sub
#End Region

End Class
