' Lets the user pick this device's numeric identifier from a list of twenty choices and saves the
' choice at once. InitialSetup reads StartupParameters.IsTabletPos to choose the tablet or station
' wording, the current stored id and the id range, and StationIdButtonClicked makes the same
' tablet-or-station choice when saving. The constructor runs InitialSetup once, and it runs again
' each time a ViewModelInitialSetupMessage arrives. Every method logs and swallows its own
' exceptions rather than passing them to the caller.
Imports System.ComponentModel
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports NormeVia.ViewModels.Base

Partial Public Class StationIdSettingViewModel
    Inherits BaseViewModel
    Public Property SelectedId() As Integer
        Get
            Return _SelectedId
        End Get
        Set(ByVal Value As Integer)
            ' Returning early on an equal value keeps bindings from being told of changes that did
            ' not happen; the other setters below follow the same rule.
            If _SelectedId = Value Then Return
            _SelectedId = Value
            OnPropertyChanged(NameOf(SelectedId))
        End Set
    End Property
    Dim _SelectedId As Integer

    Public Property IdList() As ObservableCollection(Of DescriptionIntegerValuePair)
        Get
            Return _IdList
        End Get
        Set(ByVal Value As ObservableCollection(Of DescriptionIntegerValuePair))
            If Object.Equals(_IdList, Value) Then Return
            _IdList = Value
            OnPropertyChanged(NameOf(IdList))
        End Set
    End Property
    Dim _IdList As ObservableCollection(Of DescriptionIntegerValuePair)

    Public Property MainButtonCommand() As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_MainButtonCommand, Value) Then Return
            _MainButtonCommand = Value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property
    Dim _MainButtonCommand As ICommand
    Public Property StationIdButtonCommand() As ICommand
        Get
            Return _StationIdButtonCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_StationIdButtonCommand, Value) Then Return
            _StationIdButtonCommand = Value
            OnPropertyChanged(NameOf(StationIdButtonCommand))
        End Set
    End Property
    Dim _StationIdButtonCommand As ICommand

    Public Property HeaderText() As String
        Get
            Return _HeaderText
        End Get
        Set(ByVal Value As String)
            If String.Equals(_HeaderText, Value, StringComparison.Ordinal) Then Return
            _HeaderText = Value
            OnPropertyChanged(NameOf(HeaderText))
        End Set
    End Property
    Dim _HeaderText As String

    Public Property InfoText() As String
        Get
            Return _InfoText
        End Get
        Set(ByVal Value As String)
            If String.Equals(_InfoText, Value, StringComparison.Ordinal) Then Return
            _InfoText = Value
            OnPropertyChanged(NameOf(InfoText))
        End Set
    End Property
    Dim _InfoText As String

    Public Sub New()
        Try
            ' The default WeakReferenceMessenger holds this recipient weakly, so the registration
            ' alone does not keep the view model alive.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(me, Sub(r, x)
                                                                        InitialSetup()
                                                                    end Sub)
            ' The commands are created before InitialSetup runs, but any exception in this block
            ' is only logged, so construction still completes even if setup stops partway.
            MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)
            StationIdButtonCommand = New RelayCommand(Of Object)(AddressOf StationIdButtonClicked)
            
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public sub InitialSetup()
        Try
            ' A new collection is assigned on every call, so a repeat run through the messenger
            ' replaces the list rather than appending twenty more entries.
            IdList = New ObservableCollection(Of DescriptionIntegerValuePair)
            If StartupParameters.IsTabletPos() Then
                HeaderText = "SELECT THE TABLET ID"
                InfoText = "Select a unique identifier for this tablet. This setting can be accessed in Manager | System. This setting can be accessed in Order Entry | Info."
                ' The stored id is read before the list is filled, so SelectedId may not match any
                ' entry if storage holds a value outside the range built below.
                SelectedId = MiscUtilities.GetTabletId()

                'add 1 - 20 to the list.  
                For i = 51 To 70
                    ' Tablet entries show 1 to 20 but carry the values 51 to 70; for example, i =
                    ' 53 gives the description "3" and the value 53.
                    IdList.Add(New DescriptionIntegerValuePair With {.Description = (i - 50).ToString, .Value = i})
                Next
            Else
                HeaderText = "SELECT THE STATION ID"
                InfoText = "Select a unique identifier for this pos station. This setting can be accessed in Manager | System."
                SelectedId = MiscUtilities.GetPosStationId()

                'add 1 - 20 to the list.  
                For i = 1 To 20
                    ' Station entries use the same number for the label and the value, 1 to 20.
                    IdList.Add(New DescriptionIntegerValuePair With {.Description = i.ToString, .Value = i})
                Next
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub HideExtendedHeader()
        Try
            If StartupParameters.IsTabletPos() Then
                ' Only InfoText changes here; HeaderText, the list and the selection keep what
                ' InitialSetup set.
                InfoText = TT_SELECTAUNIQUETABLETID
            Else
                InfoText = TT_SELECTAUNIQUESTATIONID
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MainButtonClicked(ByVal id As String)
        Try
            Select Case id.ToLower
                Case "finished"

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub StationIdButtonClicked(ByVal id As Integer)
        Try
            ' The selection is updated before the value is saved, so the bound view shows the
            ' choice even if saving then throws and is only logged.
            SelectedId = id
            ' This branch must match the one in InitialSetup so a tablet saves a value from 51 to
            ' 70 and a station saves one from 1 to 20; tapping the tablet entry "3" saves 53.
            if StartupParameters.IsTabletPos() Then
                MiscUtilities.SetTabletId(id)
            Else
                MiscUtilities.SetPosStationId(id)
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
