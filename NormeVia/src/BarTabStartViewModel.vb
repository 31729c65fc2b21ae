' This view model drives a screen for starting a bar tab, where on-screen keyboard keys edit
' either a tab name or a numeric limit and a save or cancel button ends the flow. The constructor
' wires three relay commands, runs InitialSetup once while blocking, and then calls SetEditMode.
' StartNew prepares the state for each order. Save either renames an existing tab through
' PosExtensions or builds a BarTab and posts it through HttpClient, then sends messages to reload
' the tab list and hide the screen. defaultBarTabLimit is loaded by InitialSetup and read by
' StartNew, the clear key and Save.
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Public Class BarTabStartViewModel
  Inherits BaseViewModel

#Region "Properties"

#Region "Local Fields"

  ''' <summary>
  ''' Tab id passed to StartNew; only UpdateBarTabNameDatacap reads it, when the rename path is
  ''' taken.
  ''' </summary>
  Private datacapBarTabId As Integer
  ''' <summary>
  ''' Holds the "DefaultBarTabAmount" setting once InitialSetup has awaited it, and stays Nothing
  ''' before that. Clear, StartNew and Save fall back to it.
  ''' </summary>
  Private defaultBarTabLimit As String

#End Region

  ''' <summary>
  ''' StartNew sets this to false for a pre-authorised tab, and Save then takes the rename-only path
  ''' instead of creating a new tab.
  ''' </summary>
  Private _BarTabLimitVisible As Boolean
  Public Property BarTabLimitVisible() As Boolean
    Get
      Return _BarTabLimitVisible
    End Get
    Set
      If _BarTabLimitVisible = Value Then Return
      _BarTabLimitVisible = Value
      OnPropertyChanged()
    End Set
  End Property

#Region "Enum of fields that can be edited"

  ''' <summary>
  ''' Tells which field the keyboard writes into; SetEditMode flips between the two values.
  ''' </summary>
  Public Enum eEditMode
    BarTabName
    BarTabLimit
  End Enum
#End Region


  Private _EditMode As eEditMode
  Public Property EditMode() As eEditMode
    Get
      Return _EditMode
    End Get
    Set
      If _EditMode = Value Then Return
      _EditMode = Value
      OnPropertyChanged()
    End Set
  End Property

#Region "Local Privates"

#Region "Order ID"

  Private _OrderId As Integer
  Public Property OrderId() As Integer
    Get
      Return _OrderId
    End Get
    Set
      If _OrderId = Value Then Return
      _OrderId = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

#Region "BarTab Name"

  Private _BarTabName As String
  Public Property BarTabName() As String
    Get
      Return _BarTabName
    End Get
    Set
      If String.Equals(_BarTabName, Value, StringComparison.Ordinal) Then Return
      _BarTabName = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

#Region "BarTab Limit"

  Private _BarTabLimit As String
  Public Property BarTabLimit() As String
    Get
      Return _BarTabLimit
    End Get
    Set
      If String.Equals(_BarTabLimit, Value, StringComparison.Ordinal) Then Return
      _BarTabLimit = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

#Region "BarTab Limit Display"

  Private _BarTabLimitDisplay As String
  Public Property BarTabLimitDisplay() As String
    Get
      Return _BarTabLimitDisplay
    End Get
    Set
      If String.Equals(_BarTabLimitDisplay, Value, StringComparison.Ordinal) Then Return
      _BarTabLimitDisplay = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

#Region "Name - Limit "

  ''' <summary>
  ''' Holds colour names as text, "Yellow" for the field being edited and "White" for the other, set
  ''' only by SetEditMode.
  ''' </summary>
  Private _NameFieldBackground As String
  Public Property NameFieldBackground As String
    Get
      Return _NameFieldBackground
    End Get
    Set
      If String.Equals(_NameFieldBackground, Value, StringComparison.Ordinal) Then Return
      _NameFieldBackground = Value
      OnPropertyChanged()
    End Set
  End Property

  Private _LimitFieldBackground As String
  Public Property LimitFieldBackground As String
    Get
      Return _LimitFieldBackground
    End Get
    Set
      If String.Equals(_LimitFieldBackground, Value, StringComparison.Ordinal) Then Return
      _LimitFieldBackground = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

  Private _EditModeCommand As ICommand
  Public Property EditModeCommand() As ICommand
    Get
      Return _EditModeCommand
    End Get
    Set
      If Equals(_EditModeCommand, Value) Then Return
      _EditModeCommand = Value
      OnPropertyChanged()
    End Set
  End Property


  Private _ButtonClickCommand As ICommand
  Public Property ButtonClickCommand() As ICommand
    Get
      Return _ButtonClickCommand
    End Get
    Set
      If Equals(_ButtonClickCommand, Value) Then Return
      _ButtonClickCommand = Value
      OnPropertyChanged()
    End Set
  End Property

  Private _MainButtonCommand As ICommand
  Public Property MainButtonCommand() As ICommand
    Get
      Return _MainButtonCommand
    End Get
    Set
      If Equals(_MainButtonCommand, Value) Then Return
      _MainButtonCommand = Value
      OnPropertyChanged()
    End Set
  End Property

  ''' <summary>
  ''' True only in name mode, so the view can disable letter keys while a limit is typed.
  ''' </summary>
  Private _NonNumericButtonEnabled As Boolean

  Public Property NonNumericButtonEnabled() As Boolean
    Get
      Return _NonNumericButtonEnabled
    End Get
    Set
      If _NonNumericButtonEnabled = Value Then Return
      _NonNumericButtonEnabled = Value
      OnPropertyChanged()
    End Set
  End Property

#End Region

#End Region

#Region "Constructors and Destructors"

  Public Sub New()
    Try
      ButtonClickCommand = New RelayCommand(Of String)(AddressOf KeyboardButtonClicked)
      EditModeCommand = New RelayCommand(Of Object)(Sub() SetEditMode())
      MainButtonCommand = New RelayCommand(Of String)(Async Sub(x) Await MainButtonClicked(x))

      ' Each ViewModelInitialSetupMessage reruns InitialSetup, which reloads the default limit and
      ' resets the name, the limit and the mode.
      WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r As Object, x As ViewModelInitialSetupMessage) Await InitialSetup())
      ' Waiting on Result blocks the constructor until InitialSetup finishes, so
      ' defaultBarTabLimit is loaded before SetEditMode and StartNew use it.
      Dim IgnoredReturnValue = Task.Run(Async Function() Await InitialSetup()).Result
      ' InitialSetup left EditMode at BarTabLimit, so this toggle opens the screen in name mode
      ' with the default limit kept.
      SetEditMode()
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub


#End Region

#Region "Public Methods"


  Public Sub StartNew(ByVal orderId As Integer, isDatacapPreAuth As Boolean, datacapBarTabId As Integer)
    Try
      BarTabLimitVisible = Not isDatacapPreAuth
      Me.datacapBarTabId = datacapBarTabId
      Me.OrderId = orderId
      ' Forcing limit mode first makes the toggling SetEditMode land on name mode, whatever mode
      ' was left from the last use.
      EditMode = eEditMode.BarTabLimit
      SetEditMode()
      BarTabName = ""

      ' SetEditMode does not clear the limit when it enters name mode, so the default is restored
      ' here.
      BarTabLimit = defaultBarTabLimit
      BarTabLimitDisplay = FormatCurrency(BarTabLimit)
      ' Raised explicitly because the setter stays silent when the formatted text is unchanged
      ' from the last use.
      OnPropertyChanged("BarTabLimitDisplay")
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' This toggles rather than sets: it flips EditMode to the other field, highlights that field in
  ''' yellow and enables letter keys only for the name. Entering limit mode always empties the limit,
  ''' so typed digits start a new value.
  ''' </summary>
  Private Sub SetEditMode()
    Try
      If EditMode = eEditMode.BarTabLimit Then
        EditMode = eEditMode.BarTabName
        LimitFieldBackground = "White"
        NameFieldBackground = "Yellow"
      Else
        EditMode = eEditMode.BarTabLimit
        LimitFieldBackground = "Yellow"
        NameFieldBackground = "White"
        ' With an empty start and the four-character cap, the largest limit that can be typed is
        ' "9999". For example, keys 2 and 5 give "25", shown as 25.00 in the local currency.
        BarTabLimit = ""
        BarTabLimitDisplay = FormatCurrency(0)
      End If
      ' Evaluated after the branch, so it reflects the mode just chosen.
      NonNumericButtonEnabled = EditMode = eEditMode.BarTabName
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub

  Private Sub Cancel()
    Try
      ' This only asks the screen to close; nothing typed is saved or cleared here.
      WeakReferenceMessenger.Default.Send(New HideNewBarTabMessage())
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub

  Private Sub UpdateBarTabNameDatacap()
    Try
      ' An empty name is replaced before sending, so the rename call never receives an empty
      ' string.
      If BarTabName.Length < 1 Then
        BarTabName = "BAR TAB"
      End If

      PosExtensions.OrderEntry.BarTabUpdateName(datacapBarTabId, BarTabName)

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub


#Region "Commands"

  ''' <summary>
  ''' Every on-screen key arrives here with its text; save and cancel are matched but ignored
  ''' because MainButtonClicked handles them.
  ''' </summary>
  Private Sub KeyboardButtonClicked(KeyBoardButton As String)
    Try
      ' Lowercasing lets keys such as "Clear" or "Backspace" match, while typed letters are
      ' appended below with their original case.
      Select Case KeyBoardButton.ToLower
        Case "save", "cancel"
        Case "clear"
          If EditMode = eEditMode.BarTabLimit Then
            ' Unlike entering limit mode, clear in limit mode restores the default rather than
            ' emptying the field.
            BarTabLimit = defaultBarTabLimit
          Else
            BarTabName = ""
          End If
        Case "backspace"
          If EditMode = eEditMode.BarTabLimit Then
            If BarTabLimit.Length > 0 Then
              BarTabLimit = Left(BarTabLimit, BarTabLimit.Length - 1)
            End If
          Else
            If BarTabName.Length > 0 Then
              BarTabName = Left(BarTabName, BarTabName.Length - 1)
            End If
          End If
        Case "space"
          If EditMode = eEditMode.BarTabName Then BarTabName = BarTabName & " "
        Case Else
          If EditMode = eEditMode.BarTabLimit Then
            ' Only digits are taken, up to four characters; with "250" present, the key 7 gives
            ' "2507" and a further digit is dropped.
            If IsNumeric(KeyBoardButton) AndAlso BarTabLimit.Length < 4 Then
              BarTabLimit = BarTabLimit & KeyBoardButton
            End If
          Else
            ' The check is made before appending, so a name already at 14 characters still takes
            ' one more key's whole text.
            If BarTabName.Length < 15 Then
              BarTabName = BarTabName & KeyBoardButton
            End If
          End If
      End Select

      If EditMode = eEditMode.BarTabLimit Then
        ' An empty limit, such as after entering limit mode or backspacing every digit, is not
        ' numeric and is shown as zero currency.
        If IsNumeric(BarTabLimit) Then
          BarTabLimitDisplay = FormatCurrency(BarTabLimit)
        Else
          BarTabLimitDisplay = FormatCurrency(0)
        End If
        OnPropertyChanged("BarTabLimit")
        OnPropertyChanged("BarTabLimitDisplay")
      Else
        ' Raised after the edit even though the setter has already notified.
        OnPropertyChanged("BarTabName")
      End If
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Sub

#End Region

#Region "Data Retrieval"

  ''' <summary>
  ''' Besides loading the default limit, this resets the name and the limit and switches on the
  ''' caps-lock visuals held by BaseViewModel. Any exception is logged and the fields set so far
  ''' keep their values.
  ''' </summary>
  Private Async Function InitialSetup() As Task(Of Boolean)
    Try
      defaultBarTabLimit = Await GetNumericSetting("DefaultBarTabAmount")
      CapsLockForeground = "Yellow"
      BarTabName = ""
      BarTabLimit = defaultBarTabLimit.ToString
      BarTabLimitDisplay = FormatCurrency(BarTabLimit)
      EditMode = eEditMode.BarTabLimit
      IsCapsLock = True
      CapsIcon = "M23.963,20.834L17.5,9.64c-0.825-1.429-2.175-1.429-3,0L8.037,20.834c-0.825,1.429-0.15,2.598,1.5,2.598h12.926C24.113,23.432,24.788,22.263,23.963,20.834z"
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Private Async Function MainButtonClicked(buttonId As String) As Task
    Try
      ' Ids are compared case-sensitively here, unlike the keyboard handler; any other id does
      ' nothing.
      Select Case buttonId
        Case "save"
          Await Save()
        Case "cancel"
          Cancel()
      End Select
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Private Async Function Save() As Task
    Try
      ' When the limit is hidden, only the name of the existing tab is updated, and no new tab is
      ' created.
      If Not BarTabLimitVisible Then
        UpdateBarTabNameDatacap()
      Else
        ' Just use the default value if nothing was entered , or none was selected.
        If BarTabName.Length < 1 Then BarTabName = TT_BARTAB
        ' A limit left empty by limit mode falls back to the default, so CDbl below only receives
        ' numeric text; for example, a limit of "" with a default of "50" gives an amount of 50.
        If Not IsNumeric(BarTabLimit) Then BarTabLimit = defaultBarTabLimit

        ' The name passes through the configured word filter before it is stored on the tab,
        ' whereas the rename path sends it unfiltered.
        Dim FilteredBarTabName = PosExtensions.WordFilters.ApplyWordFilter(BarTabName, Dataservice.WordFilters)

        Dim newBarTab = New BarTab With {
            .TicketId = OrderId,
            .CustomerName = FilteredBarTabName,
            .Amount = CDbl(BarTabLimit),
            .Hide = False,
            .TimeDateStamp = Now(),
            .BarTabNumber = 0,
            .PreAuthTransactionId = 0
          }
        Dim newBarTabId As Integer = Await HttpClient.StartBarTab(newBarTab)
        ' The list is told to reload before the screen hides, so it can pick up the tab just
        ' created.
        WeakReferenceMessenger.Default.Send(New OrdersListLoadBarTabsMessage())
        WeakReferenceMessenger.Default.Send(New HideNewBarTabMessage())
      End If
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

#End Region

#End Region

End Class
