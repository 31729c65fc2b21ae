' Drives an age-check screen where the user taps a year, month and day of birth and an age
' verification method, and decides whether the order may continue. Each button command stores its
' value and calls CalculateCurrentSelection, which rebuilds the summary text and enables Continue
' once the computed age reaches the minimum set by StartOver. GetCurrentSelectionAge writes the
' birthdate and age into the shared AgeVerificationLog, which MainButtonClicked later attaches to
' the current order. Every handler catches and logs its own exceptions instead of letting them
' reach the caller.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports NormeVia.Common
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports Xamarin.Forms
Imports Microsoft.VisualBasic

Public Class AgeVerificationViewModel : Inherits BaseViewModel
    ''' <summary>
    ''' Set only by StartOver and compared against the computed age in CalculateCurrentSelection to
    ''' enable Continue.
    ''' </summary>
    Private _minimumVerificationAge As Integer
    Private _ValidYears As ObservableCollection(Of Integer)
    ''' <summary>
    ''' Like the other properties here, the setter returns early when the value is unchanged, so
    ''' bound views are notified only on a real change.
    ''' </summary>
    Public Property ValidYears As ObservableCollection(Of Integer)
        Get
            Return Me._ValidYears
        End Get
        Set(value As ObservableCollection(Of Integer))
            If Object.Equals(Me._ValidYears, value) Then
                Return
            End If

            Me._ValidYears = value
            Me.OnPropertyChanged(NameOf(ValidYears))
        End Set
    End Property


    ''' <summary>
    ''' Replaced by a new instance on each StartOver; GetCurrentSelectionAge fills its Birthdate and
    ''' AgeVerified, and MainButtonClicked hands this same instance to the current order.
    ''' </summary>
    Private _AgeVerificationLog As AgeVerificationLog
    Public Property AgeVerificationLog As AgeVerificationLog
        Get
            Return Me._AgeVerificationLog
        End Get
        Set(value As AgeVerificationLog)
            If Object.Equals(Me._AgeVerificationLog, value) Then
                Return
            End If

            Me._AgeVerificationLog = value
            Me.OnPropertyChanged(NameOf(Me.AgeVerificationLog))
        End Set
    End Property

    ''' <summary>
    ''' Zero means no year has been picked yet; the age is computed only when year, month and day
    ''' are all above zero.
    ''' </summary>
    Private _SelectedYear As Integer
    Public Property SelectedYear As Integer
        Get
            Return Me._SelectedYear
        End Get
        Set(value As Integer)
            If Me._SelectedYear = value Then
                Return
            End If

            Me._SelectedYear = value
            Me.OnPropertyChanged(NameOf(SelectedYear))
        End Set
    End Property
    Private _SelectedMonth As Integer
    Public Property SelectedMonth As Integer
        Get
            Return Me._SelectedMonth
        End Get
        Set(value As Integer)
            If Me._SelectedMonth = value Then
                Return
            End If

            Me._SelectedMonth = value
            Me.OnPropertyChanged(NameOf(SelectedMonth))
        End Set
    End Property

    Private _SelectedDayOfMonth As Integer
    Public Property SelectedDayOfMonth As Integer
        Get
            Return Me._SelectedDayOfMonth
        End Get
        Set(value As Integer)
            If Me._SelectedDayOfMonth = value Then
                Return
            End If

            Me._SelectedDayOfMonth = value
            Me.OnPropertyChanged(NameOf(Me.SelectedDayOfMonth))
        End Set
    End Property


    Private _YearButtonClickedCommand As ICommand
    Public Property YearButtonClickedCommand As ICommand
        Get
            Return Me._YearButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(Me._YearButtonClickedCommand, value) Then
                Return
            End If

            Me._YearButtonClickedCommand = value
            Me.OnPropertyChanged(NameOf(YearButtonClickedCommand))
        End Set
    End Property

    Private _MonthButtonClickedCommand As ICommand
    Public Property MonthButtonClickedCommand As ICommand
        Get
            Return Me._MonthButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(Me._MonthButtonClickedCommand, value) Then
                Return
            End If

            Me._MonthButtonClickedCommand = value
            Me.OnPropertyChanged(NameOf(MonthButtonClickedCommand))
        End Set
    End Property

    Private _DayOfMonthButtonClickedCommand As ICommand
    Public Property DayOfMonthButtonClickedCommand As ICommand
        Get
            Return Me._DayOfMonthButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(Me._DayOfMonthButtonClickedCommand, value) Then
                Return
            End If

            Me._DayOfMonthButtonClickedCommand = value
            Me.OnPropertyChanged(NameOf(DayOfMonthButtonClickedCommand))
        End Set
    End Property


    Private _MainButtonClickedCommand As ICommand
    Public Property MainButtonClickedCommand As ICommand
        Get
            Return Me._MainButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(Me._MainButtonClickedCommand, value) Then
                Return
            End If

            Me._MainButtonClickedCommand = value
            Me.OnPropertyChanged(NameOf(MainButtonClickedCommand))
        End Set
    End Property

    Private _SelectedDateTimeValue As Date
    Public Property SelectedDateTimeValue As Date
        Get
            Return Me._SelectedDateTimeValue
        End Get
        Set(value As Date)
            If Date.Equals(Me._SelectedDateTimeValue, value) Then
                Return
            End If

            Me._SelectedDateTimeValue = value
            Me.OnPropertyChanged(NameOf(Me.SelectedDateTimeValue))
        End Set
    End Property


    ''' <summary>
    ''' Recomputed on every selection change as computed age &gt;= minimum age, so it stays False
    ''' while the date is incomplete unless the minimum is zero or less.
    ''' </summary>
    Private _ContinueButtonEnabled As Boolean
    Public Property ContinueButtonEnabled As Boolean
        Get
            Return _ContinueButtonEnabled
        End Get
        Set(value As Boolean)
            If Me._ContinueButtonEnabled = value Then
                Return
            End If

            Me._ContinueButtonEnabled = value
            Me.OnPropertyChanged(NameOf(Me.ContinueButtonEnabled))
        End Set
    End Property


    Private _CurrentSelectionText As String
    Public Property CurrentSelectionText As String
        Get
            Return _CurrentSelectionText
        End Get
        Set(value As String)
            If String.Equals(Me._CurrentSelectionText, value) Then
                Return
            End If

            Me._CurrentSelectionText = value
            Me.OnPropertyChanged(NameOf(CurrentSelectionText))
        End Set
    End Property

    Private _MinimumAgeRequiredText As String
    Public Property MinimumAgeRequiredText As String
        Get
            Return _MinimumAgeRequiredText
        End Get
        Set(value As String)
            If String.Equals(Me._MinimumAgeRequiredText, value) Then
                Return
            End If

            Me._MinimumAgeRequiredText = value
            Me.OnPropertyChanged(NameOf(MinimumAgeRequiredText))
        End Set
    End Property


    Private _AgeVerificationMethodCommand As ICommand
    Public Property AgeVerificationMethodCommand As ICommand
        Get
            Return Me._AgeVerificationMethodCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(Me._AgeVerificationMethodCommand, value) Then
                Return
            End If

            Me._AgeVerificationMethodCommand = value
            Me.OnPropertyChanged(NameOf(AgeVerificationMethodCommand))
        End Set
    End Property


    ''' <summary>
    ''' The collection must exist before StartOver runs, because SetValidYears clears and refills
    ''' this instance rather than replacing it.
    ''' </summary>
    Public Sub New()
        Try
            YearButtonClickedCommand = New RelayCommand(Of Object)(AddressOf YearButtonClicked)
            MonthButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MonthButtonClicked)
            DayOfMonthButtonClickedCommand = New RelayCommand(Of Object)(AddressOf DayOfMonthButtonClicked)
            MainButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MainButtonClicked)
            AgeVerificationMethodCommand = New RelayCommand(Of Object)(AddressOf AgeVerificationMethodClicked)
            ValidYears = New ObservableCollection(Of Integer)
            ' A freshly created view model starts with a minimum age of 18 until a caller runs
            ' StartOver again with another value.
            StartOver(18)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets every selection and the log for a new check; callers pass the minimum age that
    ''' Continue will require.
    ''' </summary>
    Public Sub StartOver(minimumVerificationAge As Integer)
        Try
            AgeVerificationLog = New AgeVerificationLog
            _minimumVerificationAge = minimumVerificationAge
            SelectedDayOfMonth = 0
            SelectedMonth = 0
            SelectedYear = 0
            CurrentSelectionText = String.Empty
            ' Zero marks no method chosen, which keeps the method name out of
            ' CurrentSelectionText.
            AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethodId = 0
            ContinueButtonEnabled = False
            ' The newest selectable year is the current year minus the minimum age; with 18 and
            ' current year Y the list runs from Y-18 down to Y-68.
            SetValidYears((Year(Now) - minimumVerificationAge))
            MinimumAgeRequiredText = $"{TT_MINIMUMAGEREQUIRED} {minimumVerificationAge}"
            ' Runs last so the summary text and the Continue state reflect the cleared selections.
            CalculateCurrentSelection()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks the method up by id in Dataservice.AgeVerificationMethods and stores it on the log,
    ''' then refreshes the summary so the method name appears.
    ''' </summary>
    Private Sub AgeVerificationMethodClicked(ageVerificationMethodId As Integer)
        Try
            Me.AgeVerificationLog.AgeVerificationMethod = Dataservice.AgeVerificationMethods.Where(Function(x) x.AgeVerificationMethodId = ageVerificationMethodId).FirstOrDefault
            CalculateCurrentSelection()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the summary as the method name followed, once the date is complete, by the upper-case
    ''' month name, day, year and computed age.
    ''' </summary>
    Private Sub CalculateCurrentSelection()
        Try
            CurrentSelectionText = String.Empty
            If Me.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethodId > 0 Then
                CurrentSelectionText = Me.AgeVerificationLog.AgeVerificationMethod.AgeVerificationMethod1
            End If
            If SelectedDayOfMonth > 0 AndAlso SelectedMonth > 0 AndAlso SelectedYear > 0 Then
                ' With day 5, month 3 and year Y-20, the text gains the upper-cased month name for
                ' 3, then " 5 ,Y-20"; the age part is added on the next line.
                CurrentSelectionText = $"{CurrentSelectionText} {MonthName(SelectedMonth).ToUpper.ToString } {SelectedDayOfMonth.ToString} ,{SelectedYear.ToString}"
                CurrentSelectionText = $"{CurrentSelectionText} ({TT_AGE.ToString} {GetCurrentSelectionAge.ToString})"
            End If
            ' GetCurrentSelectionAge also writes AgeVerified into the log, so the log always holds
            ' the age behind the current button state.
            ContinueButtonEnabled = (GetCurrentSelectionAge() >= _minimumVerificationAge)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub DayOfMonthButtonClicked(dayOfMonthId As Integer)
        Try
            SelectedDayOfMonth = dayOfMonthId
            CalculateCurrentSelection()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whole years of age for the selected date, or 0 when any part is still unselected or
    ''' when building the date throws.
    ''' </summary>
    Private Function GetCurrentSelectionAge() As Integer
        Try
            Dim ageVerified As Integer = 0
            If SelectedDayOfMonth > 0 AndAlso SelectedMonth > 0 AndAlso SelectedYear > 0 Then
                Dim birthdate As Date = New DateTime(SelectedYear, SelectedMonth, SelectedDayOfMonth)
                ' DateDiff by years counts only calendar-year boundaries; someone born in June of
                ' Y-20 gets 20 in March of year Y.
                ageVerified = DateDiff(DateInterval.Year, birthdate, Now)
                ' Subtracts one when this year's birthday has not yet come; in that example, March
                ' is before June, so the age becomes 19.
                If Now < DateSerial(Year(Now), Month(birthdate), Day(birthdate)) Then
                    ageVerified -= 1
                End If
                ' The birthdate is stored only for a complete date; otherwise the log keeps
                ' whatever Birthdate it already held.
                AgeVerificationLog.Birthdate = DateSerial(Year(birthdate), Month(birthdate), Day(birthdate))
            End If
            ' Runs even for an incomplete date, resetting the logged age to 0.
            AgeVerificationLog.AgeVerified = ageVerified
            Return ageVerified
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Private Sub MonthButtonClicked(monthId As Integer)
        Try
            SelectedMonth = monthId
            CalculateCurrentSelection()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the existing collection with 51 years, counting down from the given year, ctr
    ''' running 0 to 50 inclusive.
    ''' </summary>
    Private Sub SetValidYears(minimumValidYear As String)
        Try
            ValidYears.Clear()
            For ctr = 0 To 50
                ValidYears.Add(CDbl(minimumValidYear) - ctr)
            Next
            ' The collection instance does not change, so the ValidYears setter would not notify;
            ' this raise tells bindings to re-read the list.
            Me.OnPropertyChanged(NameOf(ValidYears))
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub YearButtonClicked(yearId As Integer)
        Try
            SelectedYear = yearId
            CalculateCurrentSelection()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only "CANCEL" and "CONTINUE" act; any other button id leaves the screen as it is.
    ''' </summary>
    Private Async Function MainButtonClicked(buttonId As String) As Task
        Try
            Select Case buttonId
                Case "CANCEL"
                    MainWindowRef.AgeVerificationVisible = False
                Case "CONTINUE"
                    ' When the chosen method asks for it, shows a text keyboard with the method's
                    ' prompt, a length of 20 and the log's Description as the starting text.
                    If AgeVerificationLog.AgeVerificationMethod.ShowKeyboard = True Then
                        MainWindowRef.ShowKeyboard(eOnScreenKeyboardType.TextInput, AgeVerificationLog.AgeVerificationMethod.KeyboardPrompt, 20, "", AgeVerificationLog.Description, 0, False)
                    End If
                    ' Attaches the log to the current order before the age test, so it is recorded
                    ' whether or not the category then opens.
                    OrderEntryRef.CurrentOrderInfo.AgeVerificationLog = AgeVerificationLog
                    ' Compares the logged age with the MinimumAgeVerification of the selected menu
                    ' category; when no category matches, FirstOrDefault yields 0 and any age
                    ' passes.
                    If AgeVerificationLog.AgeVerified >= (From x In OrderEntryRef.MenuCategories Where x.MenuCategoryId = OrderEntryRef.SelectedMenuCategoryId Select x.MinimumAgeVerification).FirstOrDefault Then
                        Await OrderEntryRef.MenuCategorySelected(OrderEntryRef.SelectedMenuCategoryId)
                    End If
                    ' Hides the screen whether or not the category was opened.
                    MainWindowRef.AgeVerificationVisible = False
            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
