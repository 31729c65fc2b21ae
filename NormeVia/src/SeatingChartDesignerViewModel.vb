' Backs a restaurant seating-chart screen that switches between up to five rooms, edits table
' layouts, and opens, recalls, settles, voids or transfers the orders on a tapped table. Buttons
' reach the view model as string or numeric codes through MainButtonClicked and
' SeatingChartSelected, while TableSelected fetches a table's open orders and fills the status
' panel. Other screens are reached through ServiceReferences, and the drawing surface is driven by
' MessengerSeatingChartDesigner messages. State such as CallingFunction, OrderTypeId,
' SelectedTableId and SelectedTableActiveOrder is set by earlier calls and read by later ones.
' InitialSetup must run before tables are tapped, because it loads the item-name width and the
' room captions.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Partial Public Class SeatingChartDesignerViewModel
    Inherits BaseViewModel
    ''' <summary>
    ''' Item-name width read by InitialSetup from the GuestCheckItemNameWidth setting and passed to
    ''' GetTableInUseOrders; it stays 0 until InitialSetup has run.
    ''' </summary>
    Private _itemNameLength As Integer
    ''' <summary>
    ''' Room buttons are matched to charts by fixed ids 1 to 5, so a missing id leaves that caption
    ''' as Nothing. When selectDefault is false, only the captions refresh and the current selection
    ''' is kept.
    ''' </summary>
    Public Sub LoadSeatingCharts(selectDefault As Boolean)
        Try
            Room1ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room2ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 2).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room3ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 3).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room4ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 4).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room5ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 5).Select(Function(x) x.ButtonCaption).FirstOrDefault

            If selectDefault Then
                ' The first chart flagged IsDefault wins if several are flagged. With none
                ' flagged, chart 1 is used, and if chart 1 is also absent the selection becomes
                ' Nothing.
                Dim _default = SeatingCharts.Where(Function(x) x.IsDefault = True)
                If _default.Count > 0 Then
                    SelectedSeatingChart = _default.FirstOrDefault
                Else
                    SelectedSeatingChart = SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).FirstOrDefault
                End If
            End If
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
#Region "Commands"
    ''' <summary>
    ''' The command properties are wired once in the constructor, and each forwards its parameter to
    ''' the matching handler below.
    ''' </summary>
    Public Property TableInUseSelectOrderCommand As ICommand

    Public Property SeatingChartSelectedCommand As ICommand
    Public Property TableInUseSettleCommand As ICommand
    Public Property TableInUseRecallCommand As ICommand
    Public Property MainButtonCommand As ICommand
    Public Property TableStatusCommand As ICommand
    Public Property DefaultSeatingChartCommand As ICommand
    Public Property DisableSeatingChartCommand As ICommand
    Public Property TableSelectedCommand As IAsyncRelayCommand
#End Region
#Region "Properties"
    ''' <summary>
    ''' The open orders of the last table tapped; TableSelected replaces it with a new list on every
    ''' call.
    ''' </summary>
    Public Property TableInUseOrders As List(Of OrderWithDetails)


    ''' <summary>
    ''' Filled by FillGuestsCombo with the values 0 through 50.
    ''' </summary>
    Public Property GuestsComboList As List(Of Integer) 'Fills with Property
    Public Property YesNoBooleanComboList As List(Of YesNoBoolean)
    Public Property ActiveSeatingChartDetails As List(Of SeatingChartDetail)
    Public Property ColorsList As List(Of DescriptionStringValuePair)
    Public Property SeatingChartDisplayTimeElapsed As Boolean
    Public Property TableInUseVisible As Boolean
    Public Property EditorGridVisible As Boolean
    Public Property EditModeButtonVisible As Boolean
    Public Property ReservationsVisible As Boolean
    Public Property IsRoomSettingsExpanded As Boolean
    Public Property IsTableSettingsExpanded As Boolean
    Public Property ShowEditCheckBoxIsChecked As Boolean
    Public Property TableStatusKeyVisible As Boolean
    Public Property CalledFromOrderEntryScreen As Boolean
    Public Property Room1ButtonVisible As Boolean
    Public Property Room2ButtonVisible As Boolean
    Public Property Room3ButtonVisible As Boolean
    Public Property Room4ButtonVisible As Boolean
    Public Property Room5ButtonVisible As Boolean
    Public Property TableInUseOrdersListVisible As Boolean
    Public Property TableStatusListVisible As Boolean
    Public Property TableStatusHeader As String
    Public Property ScreenMode As SeatingChartScreenMode
    Public Property TableStatusVisible As Boolean
    ''' <summary>
    ''' The id of the tapped seating chart detail (the table), taken from the tap's string
    ''' parameter; it is matched against SeatingChartDetail.SeatingChartId and sent with status
    ''' events and new orders.
    ''' </summary>
    Public Property SelectedTableId As Integer
    Public Property SelectedTableStatusId As Integer
    Public Property FillColor As String
    Public Property LineColor As String
    Public Property TableInUseText As String
    ''' <summary>
    ''' Order type given by the caller of SetPermissionAndLoadRoom and used by StartNewOrder for
    ''' orders opened from a table.
    ''' </summary>
    Public Property OrderTypeId As Integer
    Public Property SelectedSeatingChart As SeatingChart
    Public Property EditModeButtonText As String
    Public Property EditMode As Boolean
    ''' <summary>
    ''' Chooses what a table tap does in TableSelected: ChangeTable only reports the id,
    ''' TableSelectReservation does nothing, and ManageTables never starts an order or opens the
    ''' status panel.
    ''' </summary>
    Public Property CallingFunction As SeatingChartCallingFunction
    Public Property CanvasWidth As Integer
    Public Property CanvasHeight As Integer

    Public Property Room1ButtonText As String
    Public Property Room2ButtonText As String
    Public Property Room3ButtonText As String
    Public Property Room4ButtonText As String
    Public Property Room5ButtonText As String
    Public Property SelectedTableInfo As SelectedTableInfo

    ''' <summary>
    ''' Order the action buttons act on; TableSelected sets it to the table's first order, and
    ''' SetActiveOrder replaces it when the user picks another one.
    ''' </summary>
    Public Property SelectedTableActiveOrder As OrderWithDetails
#End Region

    ''' <summary>
    ''' Picks the unit by size: at least 1440 minutes shows days, more than 60 shows hours, anything
    ''' else shows plain minutes. For example, 90 gives "1.5 h", 120 gives "2.0 h", which becomes "2
    ''' h", and exactly 60 stays "60 '".
    ''' </summary>
    Private Function TimeElapsedText(minutes As Integer) As String
        Try
            Dim elapsedText = ""
            If minutes >= 1440 Then
                elapsedText = FormatNumber(minutes / 1440, 1) & " " & Strings.Left("d", 3)
            ElseIf minutes > 60 Then
                elapsedText = FormatNumber(minutes / 60, 1) & " " & Strings.Left("h", 3)
            Else
                elapsedText = minutes & " " & Strings.Left("'", 3)
            End If
            ' Removes a trailing zero decimal so whole values read cleanly, e.g. "3.0 d" becomes
            ' "3 d".
            elapsedText = Replace(elapsedText, ".0", "")
            Return elapsedText
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' This is Set by the ListView in XAML When an item is Selected see XAML For List also ListView Item Style
    ''' </summary>
    ''' <param name="order"></param>
    Private Sub SetActiveOrder(order As OrderWithDetails)
        Try
            ' Closing the list leaves the status panel showing only the chosen order for the
            ' recall, settle and other actions.
            SelectedTableActiveOrder = order
            TableInUseOrdersListVisible = False
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub

    ''' <summary>
    ''' Records the new status as an unsynced event stamped with the current user and time. The
    ''' chart is then reloaded with code 2000 so the drawn table shows the new status.
    ''' </summary>
    Private Sub SetTableStatus(tableStatusId As Integer)
        Try
            SelectedTableStatusId = tableStatusId
            Dim tblStatusEvent As New TableStatusEvent
            With tblStatusEvent
                .Archived = False
                .IsSynced = False
                .RowGuid = Guid.NewGuid
                .SeatingChartId = SelectedTableId
                .TableStatusId = SelectedTableStatusId
                .TimeDateStamp = Now
                .UserId = CurrentUser.UserId
            End With
            Dataservice.HttpClient.SaveTableStatusEvent(tblStatusEvent)
            SeatingChartSelected(2000)
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
#Region "Constructor"
    Public Sub New()
        Try
            ' Any ViewModelInitialSetupMessage re-runs InitialSetup, so settings and room data can
            ' be refreshed after construction.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x) Await InitialSetup())
            '
            'Commands
            '
            MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)
            TableStatusCommand = New RelayCommand(Of Object)(AddressOf SetTableStatus)
            DefaultSeatingChartCommand = New RelayCommand(Of Object)(AddressOf DefaultSeatingChartClicked)
            DisableSeatingChartCommand = New RelayCommand(Of Object)(Async Sub(x) Await DisableSeatingChartClicked(CBool(x)))
            TableInUseSettleCommand = New RelayCommand(Of Object)(AddressOf TableInUseSettleClicked)
            TableInUseRecallCommand = New RelayCommand(Of Object)(AddressOf TableInUseRecallClicked)
            TableInUseSelectOrderCommand = New RelayCommand(Of OrderWithDetails)(AddressOf SetActiveOrder)
            TableSelectedCommand = New AsyncRelayCommand(Of String)(Async Function(x, y) Await TableSelected(x, False))
            ' The command parameter is converted with CInt, so a view can pass codes such as "3"
            ' or "2000" as strings.
            SeatingChartSelectedCommand = New RelayCommand(Of Object)(Function(x) SeatingChartSelected(CInt(x)))
            ActiveSeatingChartDetails = New List(Of SeatingChartDetail)
            SelectedTableInfo = New SelectedTableInfo
            SelectedTableActiveOrder = New OrderWithDetails
            ' Set before SetEditMode(False) below, which replaces it with the designer caption.
            EditModeButtonText = TT_SHOWEDITCONTROLS
            '
            'Messenger
            '
            WeakReferenceMessenger.Default.Register(Of StandardMessages.SetPermissionAndLoadRoom)(Me, Async Sub(r, x) Await Me.SetPermissionAndLoadRoom(x.OrderTypeId, x.CalledFromOrderEntryScreen, SeatingChartCallingFunction.NewOrder))
            TableInUseVisible = False
            EditorGridVisible = False
            TableInUseOrders = New List(Of OrderWithDetails)
            Call SetEditMode(False)
            ' Blocks the constructor until InitialSetup finishes on a pool thread, so captions,
            ' colors and combos are ready when the view binds.
            Dim initialSetupResult = Task.Run(Async Function() Await InitialSetup()).Result
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
#End Region

    Private Sub FillGuestsCombo()
        Try
            Dim newGuestsComboList As New ObservableCollection(Of Integer)
            ' The loop bound is inclusive, giving 51 entries, with 0 first.
            For counter = 0 To 50
                newGuestsComboList.Add(counter)
            Next
            GuestsComboList = New List(Of Integer)(newGuestsComboList)
            newGuestsComboList = Nothing
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
    Private Sub FillYesNoCombos()
        Try
            ' Two entries, No first and then Yes, so a combo bound to Value can show either state.
            Dim yesnos = New ObservableCollection(Of YesNoBoolean)
            Dim yesno = New YesNoBoolean
            yesno.Text = TT_NO
            yesno.Value = False
            yesnos.Add(yesno)
            yesno = New YesNoBoolean
            yesno.Text = TT_YES
            yesno.Value = True
            yesnos.Add(yesno)
            YesNoBooleanComboList = New List(Of YesNoBoolean)(yesnos)

        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
    Private Sub LoadColors()
        Try
            Dim colorList = New ObservableCollection(Of DescriptionStringValuePair)
            ' Only names accepted by MiscUtilities.IsColorNotAsync are offered, and each is paired
            ' with a display text produced by mSplitString.SplitString.
            For Each _color In MiscUtilities.ListNamedColors()
                If MiscUtilities.IsColorNotAsync(_color) AndAlso _color.ToString <> "Red" Then ' red is for background color and we dont want user to pick it.
                    Dim color = New DescriptionStringValuePair With {
                        .Value = _color,
                        .Description = mSplitString.SplitString(_color)
                    }
                    colorList.Add(color)
                End If
            Next
            ColorsList = New List(Of DescriptionStringValuePair)(colorList)
            colorList = Nothing

        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub

#Region "Initial Setup"


    ''' <summary>
    ''' Runs on every mode change and on load because it also recomputes all five room buttons. In
    ''' edit mode every button shows so disabled rooms can still be designed; otherwise a button
    ''' follows the inverse of its chart's Disable flag.
    ''' </summary>
    Sub SetEditMode(isEditMode As Boolean)
        Try
            ' Checks the mode being left, not the new one, so the status panel closes when the
            ' designer is exited.
            If EditMode = True Then
                TableStatusVisible = False
            End If
            EditMode = isEditMode
            EditModeButtonText = If(EditMode = True, TT_EXITDESIGNER, TT_DESIGNER)
            ' Boolean? is used because FirstOrDefault over a missing chart yields no value, and
            ' the final If then treats anything not equal to True as hidden.
            Dim visibilityState As Boolean? = Not SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).Select(Function(x) x.Disable).FirstOrDefault
            visibilityState = If(EditMode = True, True, visibilityState)
            Room1ButtonVisible = If(visibilityState = True, True, False)
            '
            '
            visibilityState = Not SeatingCharts.Where(Function(x) x.SeatingChartsId = 2).Select(Function(x) x.Disable).FirstOrDefault
            visibilityState = If(EditMode = True, True, visibilityState)
            Room2ButtonVisible = If(visibilityState = True, True, False)
            '
            '
            visibilityState = Not SeatingCharts.Where(Function(x) x.SeatingChartsId = 3).Select(Function(x) x.Disable).FirstOrDefault
            visibilityState = If(EditMode = True, True, visibilityState)
            Room3ButtonVisible = If(visibilityState = True, True, False)
            '
            '
            visibilityState = Not SeatingCharts.Where(Function(x) x.SeatingChartsId = 4).Select(Function(x) x.Disable).FirstOrDefault
            visibilityState = If(EditMode = True, True, visibilityState)
            Room4ButtonVisible = If(visibilityState = True, True, False)
            '
            visibilityState = Not SeatingCharts.Where(Function(x) x.SeatingChartsId = 5).Select(Function(x) x.Disable).FirstOrDefault
            visibilityState = If(EditMode = True, True, visibilityState)
            Room5ButtonVisible = If(visibilityState = True, True, False)
            ' Tells the designer view to sync its edit checkbox with the mode just set.
            WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.ToggleCheckBoxChecked})
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
    ''' <summary>
    ''' Resets the screen to a plain, non-designer view that was not opened from order entry.
    ''' </summary>
    Private Sub PreLoadRoom()
        Try
            CalledFromOrderEntryScreen = False
            TableInUseVisible = False
            Call SetEditMode(isEditMode:=False)
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
    Private Sub DefaultSeatingChartClicked(isDefault As Boolean)
        'Called From OnUnCheckedCommand as well
        Try
            ' Only checking the box stores a new default; unchecking just refreshes the captions,
            ' so the stored default is left unchanged.
            If isDefault Then
                SeatingChartHelpers.SetDefaultSeatingChartID(SelectedSeatingChart.SeatingChartsId)
            End If
            LoadSeatingCharts(False)
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Sub
#End Region
#Region "MainButtonClicked"
    ''' <summary>
    ''' Handles the panel buttons by case-insensitive name, and names that match no case do nothing.
    ''' The commands that need an order act on SelectedTableActiveOrder. A Nothing id throws on
    ''' ToLower, and the error is logged.
    ''' </summary>
    Public Async Function MainButtonClicked(id As String) As Task
        Try
            Select Case id.ToLower
                Case "vieworders"
                    TableInUseOrdersListVisible = True
                Case "hidedetails"
                    TableStatusVisible = False
                Case "startnew"
                    Await StartNewOrder()
                    TableStatusVisible = False
                Case "recall"
                    Await RecallOrder()
                    TableStatusVisible = False
                Case "settle"
                    Await SettleOrder()
                    TableStatusVisible = False
                Case "split"
                    ' Opens the split options for the active ticket in order entry and swaps the
                    ' chart out for that screen.
                    Await ServiceReferences.OrderEntryRef.ShowSplitMethods(SelectedTableActiveOrder.Order.TicketId)
                    ServiceReferences.MainWindowRef.OrderEntryVisible = True
                    ServiceReferences.MainWindowRef.SeatingChartVisible = False
                    TableStatusVisible = False
                Case "void"
                    ' Loads the ticket into the orders list's number pad and presses button 100
                    ' there before asking for confirmation. The same two steps come first for
                    ' transfer.
                    ServiceReferences.OrdersListRef.NumberPadText = SelectedTableActiveOrder.Order.TicketId
                    Await ServiceReferences.OrdersListRef.NumberPadButtonClicked(100)
                    Await ServiceReferences.OrdersListRef.VoidShowConfirmation(SelectedTableActiveOrder.Order.TicketId)
                    ServiceReferences.MainWindowRef.SeatingChartVisible = False
                    ServiceReferences.MainWindowRef.SeatingChartVisible = False
                    TableStatusVisible = False
                Case "transfer"
                    ServiceReferences.OrdersListRef.NumberPadText = SelectedTableActiveOrder.Order.TicketId
                    Await ServiceReferences.OrdersListRef.NumberPadButtonClicked(100)
                    Await ServiceReferences.OrdersListRef.ServerTransferShowConfirmation(SelectedTableActiveOrder.Order.TicketId)
                    ServiceReferences.MainWindowRef.SeatingChartVisible = False
                    TableStatusVisible = False
                Case "combine"
                    ' Combining and check-in are carried out by whoever listens for these
                    ' messages; here only the panel closes.
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableCombine2})
                    TableStatusVisible = False
                Case "checkin"
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.CheckIn})
                    TableStatusVisible = False
                Case "tables"
                    ScreenMode = SeatingChartScreenMode.Tables
                    ReservationsVisible = False
                    SetEditMode(False)
                Case "waitinglist"
                    ScreenMode = SeatingChartScreenMode.WaitingList
                    ReservationsVisible = True
                    SetEditMode(False)
                    ' The waiting list and reservations share one screen and differ only in the
                    ' ReservationType sent, with the current room passed along in both cases.
                    Await ServiceReferences.ReservationsRef.StartOver(
                        New StandardMessages.ReservationsStartOverMessage With {
                            .ReservationType = Enums.ReservationType.Walkin,
                            .SelectedSeatingChart = SelectedSeatingChart
                        }
                    )
                Case "reservations"
                    ScreenMode = SeatingChartScreenMode.Reservations
                    ReservationsVisible = True
                    SetEditMode(False)
                    Await ServiceReferences.ReservationsRef.StartOver(
                        New StandardMessages.ReservationsStartOverMessage With {
                            .ReservationType = Enums.ReservationType.Reservation,
                            .SelectedSeatingChart = SelectedSeatingChart
                        }
                    )
            End Select
        Catch ex As Exception
            Call WriteErrorLog(ex)
        End Try
    End Function


#End Region
#Region "SeatingChartSelected"
    ''' <summary>
    ''' Dispatches numeric codes from the room buttons and the designer: 0 toggles the designer, 1
    ''' to 5 pick a room, 500 to 503 act on the table-in-use panel, 750 and 775 send transfer and
    ''' void messages, 1000 hides the chart, and 2000 reloads the current room. Codes not listed are
    ''' ignored.
    ''' </summary>
    Public Async Function SeatingChartSelected(seatingChartId As Integer) As Task
        Try
            Select Case seatingChartId
                Case 0
                    ReservationsVisible = False
                    ScreenMode = SeatingChartScreenMode.Tables
                    ' Leaving the designer also cancels any pending delete on the drawing surface.
                    ' Entering it closes the status panel instead. In both cases the editor grid
                    ' is hidden before the toggle.
                    If EditMode Then
                        ShowEditCheckBoxIsChecked = False
                        EditorGridVisible = False
                        WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableDeleteCancel})
                    Else
                        TableStatusVisible = False
                        ShowEditCheckBoxIsChecked = False
                        EditorGridVisible = False
                    End If
                    Call SetEditMode(isEditMode:=Not EditMode)
                Case 1 To 5
                    ' A pending delete in the designer is cancelled before switching rooms, so it
                    ' does not carry over to the next room's tables.
                    If EditMode Then
                        WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableDeleteCancel})
                    End If
                    ' The room is looked up by id in SeatingCharts, and the LoadSeatingChart
                    ' message then makes the view draw the new selection.
                    SelectedSeatingChart = SeatingCharts.Where(Function(x) x.SeatingChartsId = seatingChartId).FirstOrDefault
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.LoadSeatingChart})
                Case 100
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableDeleteCancel})
                Case 500
                    Await RecallOrder() : TableInUseVisible = False
                Case 501
                    Await StartNewOrder() : TableInUseVisible = False
                Case 502
                    Await SettleOrder() : TableInUseVisible = False
                Case 503
                    TableInUseVisible = False
                Case 750
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableTransfer})
                Case 755
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableDeleteCancel})
                Case 775
                    ' Sends the void message before the transfer message, so listeners see both in
                    ' that order.
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableInUseVoid})
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.TableTransfer})
                Case 1000
                    ServiceReferences.MainWindowRef.SeatingChartVisible = False
                Case 2000
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.LoadSeatingChart})
            End Select
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Function

    ''' <summary>
    ''' Entry point used by the SetPermissionAndLoadRoom message. It stores the caller's context for
    ''' TableSelected and StartNewOrder before the room reloads.
    ''' </summary>
    Public Async Function SetPermissionAndLoadRoom(orderTypeId As Integer, fromOrderEntryScreen As Boolean, seatingChartCallingFunction As SeatingChartCallingFunction) As Task
        Try
            ' The caller decides what a tapped table does; open panels close and the room shown
            ' is reloaded.
            CallingFunction = seatingChartCallingFunction
            TableStatusVisible = False
            Me.OrderTypeId = orderTypeId
            CalledFromOrderEntryScreen = fromOrderEntryScreen
            TableInUseVisible = False
            Await SeatingChartSelected(2000)
        Catch ex As Exception
            Call WriteErrorLog(ex)
        End Try
    End Function

#End Region
    ''' <summary>
    ''' TableSelected
    ''' </summary>
    Public Async Function TableSelected(Optional mobileSeatingChartId As String = "", Optional forceNewOrder As Boolean = False) As Task(Of Boolean)
        Try
            TableInUseOrders = New List(Of OrderWithDetails)
            TableStatusVisible = False
            TableStatusListVisible = False
            ' Table changes only report the chosen id through UpdateSeatingChartId and close the
            ' chart. No orders are fetched and no panel opens.
            If CallingFunction = SeatingChartCallingFunction.ChangeTable Then
                'from dropdown in Header
                ServiceReferences.MainWindowRef.SeatingChartVisible = False
                TableInUseVisible = False
                If IsNumeric(mobileSeatingChartId) Then
                    'if values is a number we pass it, in dec it could be either a seatingchart Id from message it could be nothing.
                    'if its nothing then it will be set to 1 in UpdateSeatingChartId()
                    WeakReferenceMessenger.Default.Send(New StandardMessages.UpdateSeatingChartId With {.SeatingChartId = CInt(mobileSeatingChartId)})
                End If
                ServiceReferences.MainWindowRef.SeatingChartVisible = False
                Return True
            ElseIf CallingFunction = SeatingChartCallingFunction.TableSelectReservation Then
                Return True
            Else

                SelectedTableId = mobileSeatingChartId 'SeatingChartID
                ' Orders are fetched for the table and current user, and cross-edit permission is
                ' passed so that other servers' orders can be included.
                TableInUseOrders = (Await HttpClient.GetTableInUseOrders(SelectedTableId, _itemNameLength, CurrentUser.UserId, CurrentUser.CurrentPermission.AllowCrossEdit.GetValueOrDefault)).ToList
                Dim title = ""

                ' An empty table, or a forced new order, leads either to the status picker or
                ' straight into order entry. In ManageTables mode it falls through to the summary
                ' branch, which then shows nothing, because there are no orders.
                If CallingFunction <> SeatingChartCallingFunction.ManageTables AndAlso (TableInUseOrders.Count = 0 Or forceNewOrder) Then
                    ' The status picker appears only when table statuses are enabled, the
                    ' TableSelectionAction setting is 1 and no new order was forced. Otherwise a
                    ' new order starts at once.
                    If Dataservice.TableStatusEnabled = True AndAlso CInt(Await GetNumericSetting("TableSelectionAction")) = 1 AndAlso forceNewOrder = False Then
                        Dim selectedTables = ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = SelectedTableId)
                        ' Falls back to "-" when the tapped id matches no detail in the active
                        ' room, e.g. header "Table -".
                        title = selectedTables.Select(Function(x) x.TableCaption).DefaultIfEmpty("-").FirstOrDefault
                        TableStatusHeader = $"{TT_TABLE} {title}"
                        TableStatusVisible = True
                        TableStatusListVisible = True

                        Return True
                    Else
                        Await StartNewOrder()
                        TableInUseVisible = False
                        Return True
                    End If
                Else
                    If CallingFunction <> SeatingChartCallingFunction.ManageTables Then
                        TableStatusVisible = True
                    End If
                    TableStatusKeyVisible = True
                    Dim ordersTotal As Double 'tot of all orders for this table
                    Dim guestsCount As Integer
                    For Each order In TableInUseOrders
                        ' Missing users fall back to a fixed error text, so the header is never
                        ' empty.
                        order.Order.OrderHeaderText = TT_SERVER & " " & Dataservice.Users.Where(Function(x) x.UserId = order.Order.UserId.GetValueOrDefault).Select(Function(x) x.FullNameFirstLast).DefaultIfEmpty("server name error").FirstOrDefault
                        order.Order.OrderTypeText = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = order.Order.OrderTypeId.GetValueOrDefault).Select(Function(x) x.OrderType1).FirstOrDefault & " " & order.Order.OrderId
                        order.Order.OrderTypeIconData = XamlPathConstants.XamlPathOrderTypeIcon(order.Order.OrderTypeId.GetValueOrDefault())
                        ' For example, a subtotal of 20, a surcharge of 1, a gratuity of 3 and a
                        ' discount of 2, with no delivery, give 22.
                        order.Order.OrderTotal = order.Order.Subtotal.GetValueOrDefault + order.Order.DeliveryCharge.GetValueOrDefault + order.Order.SurchargeAmount.GetValueOrDefault + order.Order.GratuityAmount.GetValueOrDefault - order.Order.Discount.GetValueOrDefault
                        order.Order.AllowSettleEnabled = CurrentUser.CurrentPermission.AllowSettle.GetValueOrDefault
                        order.Order.AllowRecallEnabled = (order.Order.UserId.GetValueOrDefault = CurrentUser.UserId) Or (CurrentUser.CurrentPermission.AllowCrossEdit.GetValueOrDefault)
                        If VatTax = True Then   ' for vat countries you cant subtract the tax from total. doing so would loose the tax value. So if the tax values are included in the subtotal, we add them to the total..
                            'i.e. Total = Total + Tax1 + Tax2 + Tax3
                            order.Order.OrderTotal = order.Order.OrderTotal + order.Order.Tax1.GetValueOrDefault + order.Order.Tax2.GetValueOrDefault + order.Order.Tax3.GetValueOrDefault
                        End If
                        ' total the guests
                        guestsCount += order.Order.Guests.GetValueOrDefault
                        ' total the order total
                        ordersTotal += order.Order.OrderTotal.GetValueOrDefault
                    Next
                    ' Sent even when no orders were found, so the designer's mode combo is updated
                    ' on every non-empty-table path.
                    WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner With {.MessageType = eMessengerSeatingChartDesigner.Table_ModeCombo3})
                    If TableInUseOrders.Count > 0 Then
                        Dim seatingChartName = ""
                        Dim sd = ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = SelectedTableId).Select(Function(x) x.TableCaption).FirstOrDefault
                        Dim timeStarted = FormatDateTime(TableInUseOrders.FirstOrDefault.Order.OrderStarted.GetValueOrDefault, DateFormat.ShortDate)
                        ' The date is shown only for orders started on an earlier day. Today's
                        ' orders show only the time, e.g. "Started 02:05 PM".
                        timeStarted = If(timeStarted = FormatDateTime(Now, DateFormat.ShortDate), "", timeStarted & " ")   ' we dont need 'today' prefixed if date is today.
                        seatingChartName = $"{ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = SelectedTableId).Select(Function(x) x.TableCaption).FirstOrDefault}" 'set the name to the seatingchartdetail name
                        ' The start time comes from the first returned order only, not from the
                        ' earliest of all of them.
                        SelectedTableInfo.TimeStartedText = TT_STARTED & " " & timeStarted & Format(TableInUseOrders.FirstOrDefault.Order.OrderStarted, "hh:mm tt")
                        TableInUseText = TT_TABLE & " " & sd & " " & TT_INUSE
                        ' Chooses singular or plural text by count, e.g. 2 orders and 1 guest give
                        ' "2 orders - 1 guest".
                        Dim orderCount As String = $"{TableInUseOrders.Count} {If(TableInUseOrders.Count = 1, TT_ORDER, TT_ORDERS)}"
                        Dim guestCount As String = $"{guestsCount} {If(guestsCount = 1, TT_GUEST, TT_GUESTS)}"
                        SelectedTableInfo.OrderCountGuestCountText = $"{orderCount} - {guestCount}"
                        SelectedTableInfo.OrdersTotalText = $"{TT_TOTAL} {FormatCurrency(ordersTotal)}"
                        ' The picker list opens only when the table has more than one order.
                        ' Otherwise the single order is already the active one.
                        TableInUseOrdersListVisible = If(TableInUseOrders.Count > 1, True, False)
                        SelectedTableActiveOrder = TableInUseOrders.FirstOrDefault
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Call WriteErrorLog(ex)
            Return False
        End Try
    End Function

#Region "InitialSetup"
    ''' <summary>
    ''' Loads the two settings first so later table taps use them. It then refreshes captions and
    ''' picks the default room, builds the color and combo lists, and resets to the non-designer
    ''' view.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            Me._itemNameLength = CInt(Await GetNumericSetting("GuestCheckItemNameWidth"))
            Me.SeatingChartDisplayTimeElapsed = Await GetBooleanSetting("SeatingChartDisplayTimeElapsed")
            LoadSeatingCharts(True)
            LoadColors()
            FillYesNoCombos()
            FillGuestsCombo()
            PreLoadRoom()
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
#Region "Form EventBased Actions"
    ''' <summary>
    ''' Settles SelectedTableActiveOrder whatever order id the command passes, then closes the
    ''' table-in-use panel.
    ''' </summary>
    Private Async Function TableInUseSettleClicked(orderId As Integer) As Task
        Try
            Await SettleOrder()
            TableInUseVisible = False
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Function

    ''' <summary>
    ''' Recalls SelectedTableActiveOrder whatever order id the command passes, then closes the
    ''' table-in-use panel.
    ''' </summary>
    Private Async Function TableInUseRecallClicked(orderId As Integer) As Task
        Try
            Await RecallOrder()
            TableInUseVisible = False
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Stores the Disable flag for the current room and refreshes the captions. The room buttons
    ''' are recomputed on the next SetEditMode call.
    ''' </summary>
    Private Async Function DisableSeatingChartClicked(isDisabled As Boolean) As Task
        Try
            Await SeatingChartHelpers.DisableSeatingChart(SelectedSeatingChart.SeatingChartsId, isDisabled)
            LoadSeatingCharts(False)
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Function

#End Region
#Region "Orders - Settle, Recall, StartNew"
    ''' <summary>
    ''' Loads the active order's ticket into the settle screen for the current user and only then
    ''' swaps the visible screens. If LoadOrder throws, the chart stays visible and the error is
    ''' logged.
    ''' </summary>
    Private Async Function SettleOrder() As Task
        Try
            Await ServiceReferences.SettleScreenRef.LoadOrder(SelectedTableActiveOrder.Order.TicketId, CurrentUser.UserId, 1, False, 0, False, False, False)
            ServiceReferences.MainWindowRef.SeatingChartVisible = False
            ServiceReferences.MainWindowRef.SettleVisible = True
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function RecallOrder() As Task
        Try
            ' Reopens the existing ticket by passing its ticket id in the second argument with no
            ' order type or table. StartNewOrder instead passes the order type and table with no
            ' ticket.
            Await ServiceReferences.OrderEntryRef.StartOrder(0, SelectedTableActiveOrder.Order.TicketId, 0, 0, 0, 0, False, False, 0, "0")
            ServiceReferences.MainWindowRef.OrderEntryVisible = True
            ServiceReferences.MainWindowRef.SeatingChartVisible = False
        Catch ex As Exception
            WriteErrorLog(ex) 'OK
        End Try
    End Function
    Private Async Function StartNewOrder() As Task
        Try
            ' A new order of the chart's order type at the selected table, then order entry in
            ' place of the chart.
            Await ServiceReferences.OrderEntryRef.StartOrder(OrderTypeId, 0, 0, 0, SelectedTableId, 0, False, False, 0, "0")
            ServiceReferences.MainWindowRef.OrderEntryVisible = True
            ServiceReferences.MainWindowRef.SeatingChartVisible = False
        Catch ex As Exception
            Call WriteErrorLog(ex) 'OK
        End Try
    End Function
#End Region

End Class
