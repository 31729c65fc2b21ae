' Drives an on-screen number pad by building the typed amount as text. StartOver must run first:
' it sets the pad type, header and decimal rule, and clears Amount. Each key press then arrives
' through NumberPadCommand as a string id and edits Amount. "continue" sends Amount to a view
' model chosen by the pad type and hides the pad, while "cancel" hides the pad without sending
' anything. Errors in each step are written to ErrorLog and not raised to the view.
Imports System.Windows.Input
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers

Public Class OnScreenNumberPadViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Picks where AmountEntered sends the result. Only AdjustUberEatsPrice is handled, so for any
    ''' other type "continue" does nothing and the pad stays visible.
    ''' </summary>
    Private onScreenNumberPadType As OnScreenNumberPadType
    Private maximumAmount As Double  'Max amount of the onscreen keypad
    Private minimumAmount As Double
    Private isCurrency As Boolean


#Region "Observables"

    Private _NumberPadCommand As ICommand
    Private _DecimalPointEnabled As Boolean
    Private _HeaderText As String
    ''' <summary>
    ''' Stays Nothing until StartOver runs, so a key press before that throws on Amount.Length and
    ''' is only logged.
    ''' </summary>
    Private _Amount As String

    ''' <summary>
    ''' Each setter returns early when the value is unchanged, so change notifications fire only on
    ''' real changes.
    ''' </summary>
    Public Property NumberPadCommand As ICommand
        Get
            Return _NumberPadCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_NumberPadCommand, value) Then
                Return
            End If
            _NumberPadCommand = value
            OnPropertyChanged(NameOf(NumberPadCommand))
        End Set
    End Property

    Public Property DecimalPointEnabled As Boolean
        Get
            Return _DecimalPointEnabled
        End Get
        Set(value As Boolean)
            If _DecimalPointEnabled = value Then
                Return
            End If
            _DecimalPointEnabled = value
            OnPropertyChanged(NameOf(DecimalPointEnabled))
        End Set
    End Property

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

    Public Property Amount As String
        Get
            Return _Amount
        End Get
        Set(value As String)
            If String.Equals(_Amount, value, StringComparison.Ordinal) Then
                Return
            End If
            _Amount = value
            OnPropertyChanged(NameOf(Amount))
        End Set
    End Property

#End Region

    Sub New()

        Try
            ' The command parameter of the pressed key arrives as the id that NumberPadClicked
            ' matches.
            NumberPadCommand = New RelayCommand(Of String)(Sub(x) NumberPadClicked(x))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, ".ctor")
        End Try

    End Sub
    Public Sub StartOver(onScreenNumberPadType As OnScreenNumberPadType, headerText As String, maximumAmount As Double, minimumAmount As Double, isCurrency As Boolean)

        Try

            Me.onScreenNumberPadType = onScreenNumberPadType
            Me.HeaderText = headerText
            Me.maximumAmount = maximumAmount
            Me.minimumAmount = minimumAmount
            Me.isCurrency = isCurrency
            ' For currency the decimal key is turned off. For example, isCurrency True gives
            ' DecimalPointEnabled False, and "." presses are then rejected.
            Me.DecimalPointEnabled = Not isCurrency

            ' Each StartOver begins a fresh entry. The setter notifies only if the previous amount
            ' was not already empty.
            Me.Amount = ""

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "StartOver")
        End Try

    End Sub

    Private Sub NumberPadClicked(id As String)

        Try

            ' Ids that match no case are ignored.
            Select Case id

                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."

                    ' Only one decimal point is allowed, and none while the decimal key is disabled.
                    If id = "." AndAlso (Not Me.DecimalPointEnabled OrElse Me.Amount.Contains(".")) Then
                        Exit Sub
                    End If

                    ' The check runs before appending, so Amount stays within
                    ' NumberPadInputLimit.
                    If Me.Amount.Length >= NumberPadInputLimit Then
                        Exit Sub
                    End If

                    ' The amount is kept as raw text and is not parsed. For example, "1", "2",
                    ' ".", "5" gives "12.5", and leading zeros or a leading "." are accepted.
                    Me.Amount = Me.Amount + id


                Case "backspace"

                    ' Backspace on an empty amount does nothing. On "12.5" it leaves "12.".
                    If Me.Amount.Length <= 0 Then Exit Sub
                    Me.Amount = Me.Amount.Substring(0, Me.Amount.Length - 1)

                Case "continue"

                    Me.AmountEntered()

                Case "cancel"
                    ' Amount is not cleared here and keeps its text until the next StartOver.
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().NumberPadVisible = False

            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "NumberPadClicked")
        End Try

    End Sub

    Private Sub AmountEntered()

        Try

            Select Case Me.onScreenNumberPadType

                Case OnScreenNumberPadType.AdjustUberEatsPrice

                    ' The unparsed text is handed over before the pad is hidden.
                    Ioc.Default.GetRequiredService(Of UberEatsViewModel).UberEatsAdjustPriceAmount = Me.Amount
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().NumberPadVisible = False

            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AmountEntered")
        End Try

    End Sub

End Class
