' Holds the text typed on an on-screen keyboard for a search. KeyboardCommand passes each key id
' to KeyboardButtonClick, which edits SearchQuery, and SetSearchType picks the hint shown in
' SearchToolTip. The constructor registers for ViewModelInitialSetupMessage so that InitialSetup
' runs each time that message is sent, and also calls it once directly.
Imports System.Windows.Input

Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.SharedObjects
Imports LormeTia
Imports SettingsHelpers
Public Class KeyboardSearchViewModel
    Inherits ViewModels.Base.BaseViewModel
#Region "Initial Setup"
    Public Sub New()
        Try
            ' Registration happens before the direct call, so any later message reruns setup.
            ' Because the messenger holds its recipients weakly, this registration alone does not
            ' keep the instance alive.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, x) InitialSetup())
            KeyboardCommand = New RelayCommand(Of String)(AddressOf KeyboardButtonClick)
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub InitialSetup()
        Try
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region
#Region "Observable Properties"
    Private _SearchQuery As String
    Public Property SearchQuery() As String
        Get
            Return _SearchQuery
        End Get
        Set(ByVal value As String)
            If String.Equals(_SearchQuery, value, StringComparison.Ordinal) Then Return
            _SearchQuery = value
            OnPropertyChanged(NameOf(SearchQuery))
        End Set
    End Property


    Private _SearchToolTip As String
    Public Property SearchToolTip() As String
        Get
            Return _SearchToolTip
        End Get
        Set(ByVal value As String)
            If String.Equals(_SearchToolTip, value, StringComparison.Ordinal) Then Return
            _SearchToolTip = value
            OnPropertyChanged(NameOf(SearchToolTip))
        End Set
    End Property


    Private _KeyboardCommand As ICommand
    Public Property KeyboardCommand() As ICommand
        Get
            Return _KeyboardCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_KeyboardCommand, value) Then Return
            _KeyboardCommand = value
            OnPropertyChanged(NameOf(KeyboardCommand))
        End Set
    End Property

#End Region
#Region "Click Commands"
    ''' <summary>
    ''' Key ids are compared in lowercase, so "Space" or "SPACE" also match, but every other id is
    ''' appended in its original case. A Nothing id throws in ToLower, and the error is logged.
    ''' </summary>
    Private Sub KeyboardButtonClick(id As String)
        Try
            Select Case id.ToLower
                Case "space"
                    SearchQuery &= " "
                Case "backspace"
                    ' SearchQuery starts as Nothing, which Len and the &= concatenation treat as
                    ' empty. Backspace on "abc" gives "ab", and on empty text it gives "".
                    SearchQuery = If(Len(SearchQuery) > 0, Left(SearchQuery, Len(SearchQuery) - 1), "")
                Case Else
                    SearchQuery &= id
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Search types other than these two leave the previous tooltip unchanged.
    ''' </summary>
    Public Sub SetSearchType(searchType As LormeTia.Enums.KeyboardSearchType)
        Try
            Select Case searchType
                Case LormeTia.Enums.KeyboardSearchType.Menu
                    SearchToolTip = TT_ENTERANYPARTOFTHEITEMNAME
                Case LormeTia.Enums.KeyboardSearchType.Customers
                    SearchToolTip = TT_FILTERBYNAMEADDRESSORPHONE
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


#End Region

End Class
