' Shows a table-status picker for a single order and records the status the user chooses. SetTable
' stores the order and seating chart ids in private fields, sets the header and loads the current
' status from the server. SetTableStatus uses those stored ids to build and save a new
' TableStatusEvent and then tells the orders list, so SetTable has to run first. Every method logs
' and swallows its own exceptions.
Imports LormeTia
Imports Dataservice
Imports MobileEntities
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Input
Imports NormeVia.ViewModels.Base

Partial Public Class TableStatusViewModel
    Inherits BaseViewModel
    ''' <summary>
    ''' Both fields start at zero and are only set by SetTable, so SetTableStatus called before
    ''' SetTable writes an event for order 0 and seating chart 0.
    ''' </summary>
    Dim _orderId, _seatingChartId As Integer

    Public Sub New()
        Try
            SetTableStatusCommand = New RelayCommand(Of Object)(AddressOf SetTableStatus)
            MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Async Function SetTable(ByVal orderId As Integer, ByVal seatingChartId As Integer) As Task
        Try
            _orderId = orderId
            _seatingChartId = seatingChartId
            ' For an order id of 42, the header becomes the translated prompt followed by " #42".
            HeaderText = TT_SELECTTHETABLESTATUSFORORDER & " #" & orderId
            ' The status is fetched by seating chart id, not by order id; a failed fetch is logged
            ' and leaves the previous selection unchanged.
            SelectedTableStatusId = Await HttpClient.GetTableStatus(seatingChartId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Sub SetTableStatus(ByVal tableStatusId As Integer)
        Try
            Dim te As New TableStatusEvent
            te.Archived = False
            te.IsSynced = False
            ' Each call creates a new event with a fresh RowGuid and IsSynced set to False, so
            ' choosing a status twice records two separate events.
            te.RowGuid = Guid.NewGuid
            te.SeatingChartId = _seatingChartId
            te.TableStatusId = tableStatusId
            te.TicketId = _orderId
            te.TimeDateStamp = Now
            te.UserId = CurrentUser.UserId

            HttpClient.SaveTableStatusEvent(te)
            ' The orders list is told of the change right after the save call, using the stored
            ' order id and the newly chosen status.
            ServiceReferences.OrdersListRef.TableStatusUpdated(_orderId, tableStatusId)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub MainButtonClicked(ByVal id As String)
        Try
            ' The id is lowercased, so "Hide" and "hide" both match; any other id does nothing,
            ' and a null id throws and is only logged.
            Select Case id.ToLower
                Case "hide"
                    ServiceReferences.OrdersListRef.TableStatusVisible = False

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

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

    Public Property SetTableStatusCommand() As ICommand
        Get
            Return _SetTableStatusCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_SetTableStatusCommand, Value) Then Return
            _SetTableStatusCommand = Value
            OnPropertyChanged(NameOf(SetTableStatusCommand))
        End Set
    End Property
    Dim _SetTableStatusCommand As ICommand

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

    Public Property SelectedTableStatusId() As Integer
        Get
            Return _SelectedTableStatusId
        End Get
        Set(ByVal Value As Integer)
            If _SelectedTableStatusId = Value Then Return
            _SelectedTableStatusId = Value
            OnPropertyChanged(NameOf(SelectedTableStatusId))
        End Set
    End Property
    Dim _SelectedTableStatusId As Integer

End Class
