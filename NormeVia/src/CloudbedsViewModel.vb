' Holds the state and commands behind the screen that charges a point-of-sale order to a
' checked-in Cloudbeds reservation. InitialSetup loads the API token, an optional API address and
' the auto-print flag from settings, and StartOver then loads reservations and the order and
' resets the entry fields. Button presses arrive as string ids at MainButtonClicked, which drives
' the number pad, reloads, receipts and slips, and ProcessRoomCharge. ProcessRoomCharge turns the
' order's totals into Cloudbeds items, posts them with PostCustomItem and hands the reply to
' ShowResponse. The selection is kept as SelectedReservationId, where "0" means none, and is
' matched against Reservations wherever a room or guest is needed.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Input
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports Newtonsoft.Json
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports Xamarin.Essentials
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Cloudbeds
Imports PosExtensions.Utilities
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic
Imports NormeVia.ViewModels.Base

Partial Public Class CloudbedsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' These two strings are assigned to ResponseIconData: the check mark by the constructor and on
    ''' a new post in ShowResponse, the error icon for duplicates and failures.
    ''' </summary>
    Const responseIconCheckMark As String = "M256,0C114.615,0,0,114.615,0,256s114.615,256,256,256s256-114.615,256-256S397.385,0,256,0z M208,416L102,278l47-49l59,75   l185-151l23,23L208,416z"
    Const responseIconError As String = "M12,0C5.373,0,0,5.373,0,12s5.373,12,12,12s12-5.373,12-12S18.627,0,12,0z M12,19.66 c-0.938,0-1.58-0.723-1.58-1.66c0-0.964,0.669-1.66,1.58-1.66c0.963,0,1.58,0.696,1.58,1.66C13.58,18.938,12.963,19.66,12,19.66z M12.622,13.321c-0.239,0.815-0.992,0.829-1.243,0c-0.289-0.956-1.316-4.585-1.316-6.942c0-3.11,3.891-3.125,3.891,0 C13.953,8.75,12.871,12.473,12.622,13.321z"
    ''' <summary>
    ''' These fixed app item ids label the extra lines ProcessRoomCharge adds, apart from the
    ''' order-type id that AppItemIdFromOrderTypeId picks for the main line.
    ''' </summary>
    Const discountAppItemId As String = "9d056b5e-7df4-4ad6-bcb2-38195aa22363"
    Const customerGratuityAppItemId As String = "7d0749ec-16a2-43da-b5ba-0c900fbdd41d"
    Const mandatoryGratuityAppItemId As String = "39046e01-4305-4c1f-bfec-bead4bc43cb4"
    Const taxAppItemId As String = "5f087e5b-00a2-42ab-b115-92c1fdcc0422"
    Const surchargeAppItemId As String = "691dbd35-d280-4cd4-9e61-9c84aac2caa6"
    Const deliveryChargeAppItemId As String = "bb7f760b-7d9d-465e-a43c-8af72c664f70"

    ''' <summary>
    ''' InitialSetup replaces this default when a store setting is present. Endpoint names are
    ''' either appended to this string or resolved against it as BaseAddress, so it must end in "/",
    ''' because a relative name replaces the last path segment of a base without one.
    ''' </summary>
    Private baseAddress As String = "https://hotels.cloudbeds.com/api/v1.1/"

    ''' <summary>
    ''' Id of the local room charge written by SaveRoomPost. StartOver resets it to 0, and the
    ''' SIGNATURESLIP button reads it.
    ''' </summary>
    Private _currentRoomChargeId As Integer
    ''' <summary>
    ''' Balance passed to StartOver. ShowResponse displays it in the result panel.
    ''' </summary>
    Private _balanceDue As Double
    ''' <summary>
    ''' Loaded by InitialSetup. When True, SaveRoomPost prints a signature slip right after saving
    ''' the charge.
    ''' </summary>
    Private _roomChargeAutoPrintPostSignatureSlip As Boolean

    ''' <summary>
    ''' Chooses whether the number pad's enter key writes to ChargeAmountText or to
    ''' GratuityAmountText.
    ''' </summary>
    Private _numberPadMode As NumberPadMode
    ''' <summary>
    ''' "0" is the no-selection value, set by GetReservations and by tapping the selected
    ''' reservation again.
    ''' </summary>
    Private _selectedReservationId As String

    Private Enum NumberPadMode
        Amount
        Gratuity
    End Enum
    ''' <summary>
    ''' Bearer token used by every API call. It stays Nothing until InitialSetup has read the
    ''' setting.
    ''' </summary>
    Private token As String

    Private _Reservations As ObservableCollection(Of ReservationDisplay)
    Private _SelectTheReservationText As String
    Private _PleaseWaitBackground As String
    Private _SelectReservationBackground As String
    Private _PleaseWaitText As String
    Private _CurrentOrder As Ticket
    Private _NumberPadHeaderText As String
    Private _ProcessChargeButtonText As String
    Private _GratuityAmountText As String
    Private _ResponseIconData As String
    Private _TryAgainButtonVisible As Boolean
    Private _ResponseButtonsVisible As Boolean
    Private _ResponseFooterText As String
    Private _TransactionResultHeaderText As String
    Private _ResponseVisible As Boolean
    Private _ResponseFieldText1 As String
    Private _ResponseFieldValue1 As String
    Private _ResponseFieldText2 As String
    Private _ResponseFieldValue2 As String
    Private _ResponseFieldText3 As String
    Private _ResponseFieldValue3 As String
    Private _ResponseFieldText4 As String
    Private _ResponseFieldValue4 As String
    Private _ResponseFieldText6 As String
    Private _ResponseFieldValue6 As String
    Private _ResponseFieldText7 As String
    Private _ResponseFieldValue7 As String
    Private _ResponseFieldText5 As String
    Private _ResponseFieldValue5 As String
    Private _ResultsBackgroundColor As String
    Private _ResultsForegroundColor As String
    Private _PleaseWaitVisible As Boolean
    Private _OrderIdBalanceText As String
    Private _MainButtonCommand As ICommand
    Private _ReservationSelectedCommand As ICommand
    Private _ProcessRoomChargeButtonEnabled As Boolean
    Private _ChargeAmountText As String
    Private _ChargeAmountErrorVisible As Boolean
    Private _NumberPadText As String
    Private _NumberPadErrorVisible As Boolean
    Private _NumberPadVisible As Boolean

    ''' <summary>
    ''' This property and the plain ones that follow store the value and raise PropertyChanged only
    ''' when it differs. Strings are compared ordinally, so a change in case alone still notifies.
    ''' </summary>
    Public Property Reservations As ObservableCollection(Of ReservationDisplay)
        Get
            Return _Reservations
        End Get
        Set(value As ObservableCollection(Of ReservationDisplay))
            If Object.Equals(_Reservations, value) Then Return
            _Reservations = value
            OnPropertyChanged(NameOf(Reservations))
        End Set
    End Property

    Public Property SelectTheReservationText As String
        Get
            Return _SelectTheReservationText
        End Get
        Set(value As String)
            If String.Equals(_SelectTheReservationText, value, StringComparison.Ordinal) Then Return
            _SelectTheReservationText = value
            OnPropertyChanged(NameOf(SelectTheReservationText))
        End Set
    End Property

    Public Property PleaseWaitBackground As String
        Get
            Return _PleaseWaitBackground
        End Get
        Set(value As String)
            If String.Equals(_PleaseWaitBackground, value, StringComparison.Ordinal) Then Return
            _PleaseWaitBackground = value
            OnPropertyChanged(NameOf(PleaseWaitBackground))
        End Set
    End Property

    Public Property SelectReservationBackground As String
        Get
            Return _SelectReservationBackground
        End Get
        Set(value As String)
            If String.Equals(_SelectReservationBackground, value, StringComparison.Ordinal) Then Return
            _SelectReservationBackground = value
            OnPropertyChanged(NameOf(SelectReservationBackground))
        End Set
    End Property

    Public Property PleaseWaitText As String
        Get
            Return _PleaseWaitText
        End Get
        Set(value As String)
            If String.Equals(_PleaseWaitText, value, StringComparison.Ordinal) Then Return
            _PleaseWaitText = value
            OnPropertyChanged(NameOf(PleaseWaitText))
        End Set
    End Property

    Public Property CurrentOrder As Ticket
        Get
            Return _CurrentOrder
        End Get
        Set(value As Ticket)
            If Object.Equals(_CurrentOrder, value) Then Return
            _CurrentOrder = value
            OnPropertyChanged(NameOf(CurrentOrder))
        End Set
    End Property

    Public Property NumberPadHeaderText As String
        Get
            Return _NumberPadHeaderText
        End Get
        Set(value As String)
            If String.Equals(_NumberPadHeaderText, value, StringComparison.Ordinal) Then Return
            _NumberPadHeaderText = value
            OnPropertyChanged(NameOf(NumberPadHeaderText))
        End Set
    End Property

    Public Property ProcessChargeButtonText As String
        Get
            Return _ProcessChargeButtonText
        End Get
        Set(value As String)
            If String.Equals(_ProcessChargeButtonText, value, StringComparison.Ordinal) Then Return
            _ProcessChargeButtonText = value
            OnPropertyChanged(NameOf(ProcessChargeButtonText))
        End Set
    End Property

    Public Property GratuityAmountText As String
        Get
            Return _GratuityAmountText
        End Get
        Set(value As String)
            If String.Equals(_GratuityAmountText, value, StringComparison.Ordinal) Then Return
            _GratuityAmountText = value
            OnPropertyChanged(NameOf(GratuityAmountText))
        End Set
    End Property

    Public Property ResponseIconData As String
        Get
            Return _ResponseIconData
        End Get
        Set(value As String)
            If String.Equals(_ResponseIconData, value, StringComparison.Ordinal) Then Return
            _ResponseIconData = value
            OnPropertyChanged(NameOf(ResponseIconData))
        End Set
    End Property

    Public Property TryAgainButtonVisible As Boolean
        Get
            Return _TryAgainButtonVisible
        End Get
        Set(value As Boolean)
            If _TryAgainButtonVisible = value Then Return
            _TryAgainButtonVisible = value
            OnPropertyChanged(NameOf(TryAgainButtonVisible))
        End Set
    End Property

    Public Property ResponseButtonsVisible As Boolean
        Get
            Return _ResponseButtonsVisible
        End Get
        Set(value As Boolean)
            If _ResponseButtonsVisible = value Then Return
            _ResponseButtonsVisible = value
            OnPropertyChanged(NameOf(ResponseButtonsVisible))
        End Set
    End Property

    Public Property ResponseFooterText As String
        Get
            Return _ResponseFooterText
        End Get
        Set(value As String)
            If String.Equals(_ResponseFooterText, value, StringComparison.Ordinal) Then Return
            _ResponseFooterText = value
            OnPropertyChanged(NameOf(ResponseFooterText))
        End Set
    End Property

    Public Property TransactionResultHeaderText As String
        Get
            Return _TransactionResultHeaderText
        End Get
        Set(value As String)
            If String.Equals(_TransactionResultHeaderText, value, StringComparison.Ordinal) Then Return
            _TransactionResultHeaderText = value
            OnPropertyChanged(NameOf(TransactionResultHeaderText))
        End Set
    End Property

    Public Property ResponseVisible As Boolean
        Get
            Return _ResponseVisible
        End Get
        Set(value As Boolean)
            If _ResponseVisible = value Then Return
            _ResponseVisible = value
            OnPropertyChanged(NameOf(ResponseVisible))
        End Set
    End Property

    Public Property ResponseFieldText1 As String
        Get
            Return _ResponseFieldText1
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText1, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText1 = value
            OnPropertyChanged(NameOf(ResponseFieldText1))
        End Set
    End Property

    Public Property ResponseFieldValue1 As String
        Get
            Return _ResponseFieldValue1
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue1, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue1 = value
            OnPropertyChanged(NameOf(ResponseFieldValue1))
        End Set
    End Property

    Public Property ResponseFieldText2 As String
        Get
            Return _ResponseFieldText2
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText2, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText2 = value
            OnPropertyChanged(NameOf(ResponseFieldText2))
        End Set
    End Property

    Public Property ResponseFieldValue2 As String
        Get
            Return _ResponseFieldValue2
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue2, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue2 = value
            OnPropertyChanged(NameOf(ResponseFieldValue2))
        End Set
    End Property

    Public Property ResponseFieldText3 As String
        Get
            Return _ResponseFieldText3
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText3, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText3 = value
            OnPropertyChanged(NameOf(ResponseFieldText3))
        End Set
    End Property

    Public Property ResponseFieldValue3 As String
        Get
            Return _ResponseFieldValue3
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue3, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue3 = value
            OnPropertyChanged(NameOf(ResponseFieldValue3))
        End Set
    End Property

    Public Property ResponseFieldText4 As String
        Get
            Return _ResponseFieldText4
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText4, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText4 = value
            OnPropertyChanged(NameOf(ResponseFieldText4))
        End Set
    End Property

    Public Property ResponseFieldValue4 As String
        Get
            Return _ResponseFieldValue4
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue4, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue4 = value
            OnPropertyChanged(NameOf(ResponseFieldValue4))
        End Set
    End Property

    Public Property ResponseFieldText6 As String
        Get
            Return _ResponseFieldText6
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText6, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText6 = value
            OnPropertyChanged(NameOf(ResponseFieldText6))
        End Set
    End Property

    Public Property ResponseFieldValue6 As String
        Get
            Return _ResponseFieldValue6
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue6, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue6 = value
            OnPropertyChanged(NameOf(ResponseFieldValue6))
        End Set
    End Property

    Public Property ResponseFieldText7 As String
        Get
            Return _ResponseFieldText7
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText7, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText7 = value
            OnPropertyChanged(NameOf(ResponseFieldText7))
        End Set
    End Property

    Public Property ResponseFieldValue7 As String
        Get
            Return _ResponseFieldValue7
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue7, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue7 = value
            OnPropertyChanged(NameOf(ResponseFieldValue7))
        End Set
    End Property

    Public Property ResponseFieldText5 As String
        Get
            Return _ResponseFieldText5
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText5, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText5 = value
            OnPropertyChanged(NameOf(ResponseFieldText5))
        End Set
    End Property

    Public Property ResponseFieldValue5 As String
        Get
            Return _ResponseFieldValue5
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue5, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue5 = value
            OnPropertyChanged(NameOf(ResponseFieldValue5))
        End Set
    End Property

    Public Property ResultsBackgroundColor As String
        Get
            Return _ResultsBackgroundColor
        End Get
        Set(value As String)
            If String.Equals(_ResultsBackgroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsBackgroundColor = value
            OnPropertyChanged(NameOf(ResultsBackgroundColor))
        End Set
    End Property

    Public Property ResultsForegroundColor As String
        Get
            Return _ResultsForegroundColor
        End Get
        Set(value As String)
            If String.Equals(_ResultsForegroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsForegroundColor = value
            OnPropertyChanged(NameOf(ResultsForegroundColor))
        End Set
    End Property

    Public Property PleaseWaitVisible As Boolean
        Get
            Return _PleaseWaitVisible
        End Get
        Set(value As Boolean)
            If _PleaseWaitVisible = value Then Return
            _PleaseWaitVisible = value
            OnPropertyChanged(NameOf(PleaseWaitVisible))
        End Set
    End Property

    Public Property OrderIdBalanceText As String
        Get
            Return _OrderIdBalanceText
        End Get
        Set(value As String)
            If String.Equals(_OrderIdBalanceText, value, StringComparison.Ordinal) Then Return
            _OrderIdBalanceText = value
            OnPropertyChanged(NameOf(OrderIdBalanceText))
        End Set
    End Property

    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Public Property ReservationSelectedCommand As ICommand
        Get
            Return _ReservationSelectedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_ReservationSelectedCommand, value) Then Return
            _ReservationSelectedCommand = value
            OnPropertyChanged(NameOf(ReservationSelectedCommand))
        End Set
    End Property

    Public Property ProcessRoomChargeButtonEnabled As Boolean
        Get
            Return _ProcessRoomChargeButtonEnabled
        End Get
        Set(value As Boolean)
            If _ProcessRoomChargeButtonEnabled = value Then Return
            _ProcessRoomChargeButtonEnabled = value
            OnPropertyChanged(NameOf(ProcessRoomChargeButtonEnabled))
        End Set
    End Property

    Public Property ChargeAmountText As String
        Get
            Return _ChargeAmountText
        End Get
        Set(value As String)
            If String.Equals(_ChargeAmountText, value, StringComparison.Ordinal) Then Return
            _ChargeAmountText = value
            OnPropertyChanged(NameOf(ChargeAmountText))
        End Set
    End Property

    Public Property ChargeAmountErrorVisible As Boolean
        Get
            Return _ChargeAmountErrorVisible
        End Get
        Set(value As Boolean)
            If _ChargeAmountErrorVisible = value Then Return
            _ChargeAmountErrorVisible = value
            OnPropertyChanged(NameOf(ChargeAmountErrorVisible))
        End Set
    End Property

    Public Property NumberPadText As String
        Get
            Return _NumberPadText
        End Get
        Set(value As String)
            If String.Equals(_NumberPadText, value, StringComparison.Ordinal) Then Return
            _NumberPadText = value
            OnPropertyChanged(NameOf(NumberPadText))
        End Set
    End Property

    Public Property NumberPadErrorVisible As Boolean
        Get
            Return _NumberPadErrorVisible
        End Get
        Set(value As Boolean)
            If _NumberPadErrorVisible = value Then Return
            _NumberPadErrorVisible = value
            OnPropertyChanged(NameOf(NumberPadErrorVisible))
        End Set
    End Property

    Public Property NumberPadVisible As Boolean
        Get
            Return _NumberPadVisible
        End Get
        Set(value As Boolean)
            If _NumberPadVisible = value Then Return
            _NumberPadVisible = value
            OnPropertyChanged(NameOf(NumberPadVisible))
        End Set
    End Property


    ''' <summary>
    ''' Besides notifying, the setter recomputes the process button state and the selection
    ''' background, so every change of selection, including a reset to "0", refreshes both.
    ''' </summary>
    Public Property SelectedReservationId As String
        Get
            Return _selectedReservationId
        End Get
        Set(value As String)
            If String.Equals(_selectedReservationId, value, StringComparison.Ordinal) Then
                Return
            End If
            _selectedReservationId = value
            OnPropertyChanged(NameOf(SelectedReservationId))
            ' "0" disables the process button and turns the selection area red; any other id, even
            ' one not in the list, enables it.
            ProcessRoomChargeButtonEnabled = If(SelectedReservationId = "0", False, True)
            SelectReservationBackground = If(SelectedReservationId = "0", "Red", "Transparent")
            ' A change notification is also raised for the name "SelectedFolioIndex", so bindings
            ' on that name refresh with the selection.
            Me.OnPropertyChanged("SelectedFolioIndex")
        End Set
    End Property


    ''' <summary>
    ''' Wires the commands and initial visuals and starts InitialSetup. Errors during construction
    ''' are logged, so the view model is still created.
    ''' </summary>
    Public Sub New()
        Try
            ' Each ViewModelInitialSetupMessage reruns InitialSetup, reloading the token, address
            ' and print flag. The messenger holds this instance only weakly.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(x, y) Await InitialSetup())
            ' RelayCommand runs MainButtonClicked and drops its task, so that method's own catch
            ' is the only place its errors are handled.
            MainButtonCommand = New RelayCommand(Of Object)(Sub(a0) MainButtonClicked(CStr(a0)))
            ReservationSelectedCommand = New RelayCommand(Of Object)(Sub(a0) ReservationSelected(CStr(a0)))
            ResultsBackgroundColor = "Green"
            ResultsForegroundColor = "White"
            ResponseIconData = responseIconCheckMark
            ResponseVisible = False
            PleaseWaitVisible = False
            NumberPadVisible = False
            ' The call is not awaited, because a constructor cannot await. Settings may still be
            ' unloaded when the constructor returns, and InitialSetup handles its own errors.
            InitialSetup()
        Catch ex As Exception
            WriteErrorLog(ex, ".ctor")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the settings that the API calls depend on and sets the please-wait panel defaults.
    ''' Failures are logged, leaving the previous values in place.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            token = Await GetStringSetting("CloudbedsApiToken")
            ' The API's address may be set for the store (with its trailing slash); else Cloudbeds' own.
            Dim apiUrl As String = Await GetStringSetting("CloudbedsApiUrl")
            ' In Visual Basic, comparing a Nothing string to "" is True, so both a missing and an
            ' empty setting keep the current baseAddress.
            If apiUrl <> "" Then baseAddress = apiUrl
            _roomChargeAutoPrintPostSignatureSlip = Await GetBooleanSetting("RoomChargeAutoPrintPostSignatureSlip")
            PleaseWaitBackground = "Khaki"
            PleaseWaitText = TT_TRANSACTIONINPROGRESS
        Catch ex As Exception
            WriteErrorLog(ex, "InitialSetup")
        End Try
    End Function


    ''' <summary>
    ''' Reloads the reservation list from the API. It clears the selection first, so the process
    ''' button is disabled while loading and no stale id stays selected.
    ''' </summary>
    Public Async Function GetReservations() As Task
        Try
            SelectedReservationId = CStr(0)
            SelectTheReservationText = "Loading Reservations..."
            Reservations = New ObservableCollection(Of ReservationDisplay)
            Dim reservationList As List(Of ReservationDisplay) = Await GetReservationsAPI()
            ' A failed load gives Nothing, which becomes an empty list, so the screen shows no
            ' reservations rather than the previous ones.
            If reservationList Is Nothing Then
                reservationList = New List(Of ReservationDisplay)
            End If
            ' Rows are sorted by last name with the culture-aware String.CompareTo. A row whose
            ' own last name is Nothing makes the sort throw, leaving the empty list and "Loading
            ' Reservations..." on screen.
            reservationList.Sort(Function(x, y) x.LastName.CompareTo(y.LastName))
            Reservations = New ObservableCollection(Of ReservationDisplay)(reservationList.ToList())
            SelectTheReservationText = TT_SELECTTHERESERVATION
            SelectReservationBackground = "Transparent"
        Catch ex As Exception
            WriteErrorLog(ex, "GetReservations")
        End Try
    End Function


    ''' <summary>
    ''' Prepares the screen for a new order. Reservations are loaded first, then the order and its
    ''' details; CashierUserId is set from the argument because later steps read it; and the
    ''' amounts, texts and panels are reset.
    ''' </summary>
    Public Async Function StartOver(orderId As Integer, balanceDue As Double, cashierId As Integer) As Task
        Try
            Await GetReservations()
            SelectReservationBackground = "DarkGoldenrod"
            CurrentOrder = Await HttpClient.GetOrder(orderId)
            ' Order details are fetched separately and replace the order's TicketDetails.
            CurrentOrder.TicketDetails = New List(Of TicketDetail)(Await HttpClient.GetOrderDetails(orderId, 15, False, "DarkSlateGray"))
            CurrentOrder.CashierUserId = cashierId
            _balanceDue = balanceDue
            ' The room charge id is cleared so a signature slip for this order can't pick up the
            ' previous order's charge.
            _currentRoomChargeId = 0
            NumberPadHeaderText = TT_ENTERTHEGRATUITY
            PleaseWaitText = TT_RETRIEVINGFOLIOS
            PleaseWaitBackground = "Khaki"
            SelectReservationBackground = "Transparent"
            ' For order 42 with a balance of 18.5, this reads the TT_ORDERNO text, "42", a run of
            ' spaces, 18.5 formatted as currency, and the TT_BALANCEDUE text.
            OrderIdBalanceText = TT_ORDERNO & " " & CStr(orderId) & "           " & FormatCurrency(balanceDue) & " " & TT_BALANCEDUE
            ' The charge starts at the full balance and the gratuity at zero, both as currency
            ' text that the later CDbl calls turn back into numbers.
            ChargeAmountText = FormatCurrency(balanceDue)
            GratuityAmountText = FormatCurrency(0)
            UpdateProcessButtonText()
            ChargeAmountErrorVisible = False
            NumberPadVisible = False
            PleaseWaitVisible = False
            ResponseVisible = False
            ResponseButtonsVisible = False
            TryAgainButtonVisible = True
        Catch ex As Exception
            WriteErrorLog(ex, "StartOver")
        End Try
    End Function


    ''' <summary>
    ''' Dispatches every screen button by its upper-cased id. Any exception is logged and the screen
    ''' stays as it was.
    ''' </summary>
    Private Async Function MainButtonClicked(buttonId As String) As Task
        Try
            Select Case buttonId.ToUpper()
                Case "CLOUDBEDSLOGIN"
                    Process.Start("https://hotels.cloudbeds.com/connect/APP_ID#/app/CLIENT_ID")
                Case "HELP"
                    Process.Start("https://help.example/#t=cloudbeds_overview.htm")
                Case "TRYAGAIN"
                    ResponseVisible = False
                Case "PRINTRECEIPT"
                    ' Prints the receipt for the current order. The order id falls back to 0 when
                    ' the order has none.
                    Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault, False, False, False, False, False, "", True)
                Case "SIGNATURESLIP"
                    ' If the selection is not in the list, the slip is printed with an empty room
                    ' and guest name instead of failing.
                    Dim selectedReservation As ReservationDisplay = Reservations.Where(Function(x) x.ReservationId = SelectedReservationId).FirstOrDefault()
                    With CurrentOrder
                        ' CashierUserId.Value throws when it is Nothing. StartOver sets it, so
                        ' this case needs StartOver to have run for the current order.
                        Dim img As String = Await HttpClient.CloudbedsSignatureSlip(_currentRoomChargeId, .OrderId.GetValueOrDefault, .UserId.GetValueOrDefault, .CashierUserId.Value, CDbl(ChargeAmountText), CDbl(GratuityAmountText), If(selectedReservation IsNot Nothing, selectedReservation.Room, ""), If(selectedReservation IsNot Nothing, selectedReservation.GuestName, ""))
                        Dataservice.PrintReport(img)
                    End With
                Case "ROOMNUMBER"
                    ShowKeyboard(eOnScreenKeyboardType.Numeric, "ENTER THE ROOM NUMBER", 20, "", "", 0, False)
                Case "GRATUITYAMOUNT"
                    ' The gratuity and charge keys open the number pad empty, with the header
                    ' naming which field the entry will replace.
                    _numberPadMode = NumberPadMode.Gratuity
                    NumberPadText = ""
                    NumberPadHeaderText = TT_ENTERTHEGRATUITY
                    NumberPadErrorVisible = False
                    NumberPadVisible = True
                Case "CHARGEAMOUNT"
                    _numberPadMode = NumberPadMode.Amount
                    NumberPadText = ""
                    NumberPadHeaderText = TT_ENTERTHEAMOUNTLESSGRATUITY
                    NumberPadErrorVisible = False
                    NumberPadVisible = True
                Case "GETRESERVATIONS"
                    Await GetReservations()
                Case "PROCESSROOMCHARGE"
                    Await ProcessRoomCharge()
                Case "CANCEL"
                    ServiceReferences.MainWindowRef().RoomChargeVisible = False
                Case "FINISHED"
                    ServiceReferences.OrdersListRef().GetOrdersCommand.Execute(0)
                    ServiceReferences.MainWindowRef().RoomChargeVisible = False
                ' "88", "99" and "100" are the number pad's close, clear and enter keys.
                Case "88"
                    NumberPadVisible = False
                Case "99"
                    NumberPadText = ""
                Case "100"
                    NumberPadErrorVisible = False
                    ' Only numeric text is accepted. It replaces the chosen field as typed, and
                    ' the process button total is then recomputed from both fields.
                    If IsNumeric(NumberPadText) Then
                        If _numberPadMode = NumberPadMode.Amount Then
                            ChargeAmountText = NumberPadText
                        Else
                            GratuityAmountText = NumberPadText
                        End If
                        UpdateProcessButtonText()
                        NumberPadVisible = False
                    Else
                        NumberPadErrorVisible = True
                    End If
                ' Digit keys append to the pad text.
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                    Dim newText As String = ""
                    ' The pad text stops growing once it reaches NumberPadInputLimit characters,
                    ' and further digits are ignored.
                    If Len(NumberPadText) < NumberPadInputLimit Then
                        newText = NumberPadText & buttonId
                        ' CurrencyField receives the digit's character code, for example "7" gives
                        ' 7 + 48 = 55.
                        NumberPadText = CurrencyField(newText, CInt(CDbl(buttonId) + 48), False)
                    End If
            End Select
        Catch ex As Exception
            WriteErrorLog(ex, "MainButtonClicked")
        End Try
    End Function


    ''' <summary>
    ''' For a charge of 12.5 and a gratuity of 2, the button reads the TT_CHARGE text followed by
    ''' 14.50 as currency. Non-numeric text makes CDbl throw, and the old button text stays.
    ''' </summary>
    Private Sub UpdateProcessButtonText()
        Try
            ProcessChargeButtonText = TT_CHARGE + " " + FormatCurrency(FormatNumber(CDbl(ChargeAmountText) + CDbl(GratuityAmountText), 2))
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateProcessButtonText")
        End Try
    End Sub


    ''' <summary>
    ''' Tapping the reservation that is already selected clears the selection back to "0"; tapping
    ''' any other reservation selects it.
    ''' </summary>
    Private Sub ReservationSelected(reservationId As String)
        Try
            If Not SelectedReservationId = reservationId Then
                SelectedReservationId = reservationId
            Else
                SelectedReservationId = 0.ToString()
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "ReservationSelected")
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether taxes are added on top of product prices. It returns the setting of the
    ''' first tax or fee available for "product", and False when there is none or either API call
    ''' fails.
    ''' </summary>
    Private Async Function GetTaxExclusive() As Task(Of Boolean)
        Try
            Dim hotelDetails = Await GetHotelDetails()
            ' If GetHotelDetails returned Nothing, reading .data throws and the catch returns
            ' False.
            Dim taxesAndFees = Await GetTaxesAndFees(hotelDetails.data.propertyID.ToString())
            For Each taxOrFee In taxesAndFees.data
                ' The inner loop returns on its first match, so later taxes and fees are never
                ' consulted.
                For Each availableFor In taxOrFee.availableFor.Where(Function(x) x = "product")
                    Return taxOrFee.inclusiveOrExclusive = "exclusive"
                Next
            Next
            Return False
        Catch ex As Exception
            WriteErrorLog(ex, "GetTaxExclusive")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds the Cloudbeds items from the current order and posts them. The posted amounts come
    ''' from the order's own fields plus the gratuity text, and ChargeAmountText is not used here.
    ''' </summary>
    Private Async Function ProcessRoomCharge() As Task
        Try
            ' If no order type matches, the name is Nothing, and the item name then begins with a
            ' space.
            Dim orderTypeName As String = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = CurrentOrder.OrderTypeId).Select(Function(x) x.OrderType1).FirstOrDefault()
            Dim roomId As String = Reservations.Where(Function(x) x.ReservationId = SelectedReservationId).Select(Function(x) x.Room).FirstOrDefault()
            Dim customItem As New CustomItem With {
                .ReservationId = SelectedReservationId,
                .RoomId = roomId,
                .ReferenceId = CurrentOrder.OrderId.GetValueOrDefault.ToString()
            }
            Dim subtotal As Double = CurrentOrder.Subtotal.GetValueOrDefault
            ' Tax amounts that are Nothing count as 0 in this total.
            Dim taxTotal As Double = CurrentOrder.Tax1.GetValueOrDefault + CurrentOrder.Tax2.GetValueOrDefault + CurrentOrder.Tax3.GetValueOrDefault
            Dim surcharge As Double = CurrentOrder.SurchargeAmount.GetValueOrDefault
            Dim deliveryCharge As Double = CurrentOrder.DeliveryCharge.GetValueOrDefault
            Dim mandatoryGratuity As Double = CurrentOrder.GratuityAmount.GetValueOrDefault
            ' Gratuity text that is not numeric counts as no gratuity, and no gratuity line is
            ' added.
            Dim customerGratuity As Double = If(IsNumeric(GratuityAmountText), CDbl(GratuityAmountText), 0)
            Dim discount As Double = CurrentOrder.Discount.GetValueOrDefault
            ' This runs two API calls, hotel details and then taxes and fees, before every post.
            Dim taxExclusive As Boolean = Await GetTaxExclusive()

            Dim itemTaxes As New List(Of ItemTax)
            ' Comparing a Nothing tax to 0 yields Nothing, which If treats as False, so only
            ' positive taxes are listed.
            If CurrentOrder.Tax1 > 0 Then
                itemTaxes.Add(New ItemTax With {.TaxName = "T1", .TaxValue = CurrentOrder.Tax1.GetValueOrDefault})
            End If
            If CurrentOrder.Tax2 > 0 Then
                itemTaxes.Add(New ItemTax With {.TaxName = "T2", .TaxValue = CurrentOrder.Tax2.GetValueOrDefault})
            End If
            If CurrentOrder.Tax3 > 0 Then
                itemTaxes.Add(New ItemTax With {.TaxName = "T3", .TaxValue = CurrentOrder.Tax3.GetValueOrDefault})
            End If

            ' With a subtotal of 20 and taxes of 1.60, the exclusive case sends one item priced
            ' 21.60. The other case sends an item of 20 plus a separate tax line of 1.60.
            ' OrderTypeId.Value throws when it is Nothing.
            customItem.Items.Add(New Cloudbeds.Item With {
                .AppItemId = AppItemIdFromOrderTypeId(CurrentOrder.OrderTypeId.Value),
                .ItemQuantity = 1,
                .ItemPrice = If(taxExclusive, subtotal + taxTotal, subtotal),
                .ItemName = orderTypeName & " " & TT_ORDER & " #" & CurrentOrder.TicketId,
                .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId,
                .ItemTaxes = itemTaxes
            })
            ' A separate tax line is added only when taxes were not already folded into the main
            ' item's price.
            If taxTotal > 0 AndAlso Not taxExclusive Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = taxAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = taxTotal,
                    .ItemName = TT_TAX,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If
            ' The customer gratuity, mandatory gratuity, surcharge and delivery charge each become
            ' their own line, and only when positive.
            If customerGratuity > 0 Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = customerGratuityAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = customerGratuity,
                    .ItemName = TT_GRATUITY,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If
            If mandatoryGratuity > 0 Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = mandatoryGratuityAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = mandatoryGratuity,
                    .ItemName = TT_MANDATORYGRATUITIES,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If
            If surcharge > 0 Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = surchargeAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = surcharge,
                    .ItemName = TT_SURCHARGE,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If
            If deliveryCharge > 0 Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = deliveryChargeAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = deliveryCharge,
                    .ItemName = TT_DELIVERYCHARGE,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If
            ' The discount is sent negated, so a discount of 5 becomes an item priced -5. Any
            ' non-zero value is sent.
            If discount <> 0 Then
                customItem.Items.Add(New Cloudbeds.Item With {
                    .AppItemId = discountAppItemId,
                    .ItemQuantity = 1,
                    .ItemPrice = discount * -1,
                    .ItemName = TT_DISCOUNT,
                    .ItemNote = TT_ORDER & " #" & CurrentOrder.OrderId
                })
            End If

            ' The please-wait panel is shown before the post, and ShowResponse or the catch below hides it.
            PleaseWaitText = TT_TRANSACTIONINPROGRESS
            ' The please-wait panel uses a yellow background while the post is in progress.
            PleaseWaitBackground = "Yellow"
            PleaseWaitVisible = True
            ' Exceptions from the post other than FileNotFoundException end in the catch below,
            ' which logs them, hides the panel and shows an error notification.
            Dim response As PostCustomItemResponse = Await PostCustomItem(customItem)
            Await ShowResponse(response)
        Catch ex As Exception
            WriteErrorLog(ex, "ProcessRoomCharge")
            ' The please-wait panel is hidden here because ShowResponse did not get to hide it.
            PleaseWaitVisible = False
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = ex.Message, .MessageType = NotificationMessageType.Error, .Title = "Room Charge Error"})
        End Try
    End Function


    ''' <summary>
    ''' Returns the selected reservation's room, or the text "error" when the selection is not in
    ''' the list or the lookup throws.
    ''' </summary>
    Private Function GetSelectedRoomNumber() As String
        Try
            Dim reservation As ReservationDisplay = Reservations.Where(Function(x) x.ReservationId = SelectedReservationId).FirstOrDefault()
            If reservation IsNot Nothing Then
                Return reservation.Room
            Else
                Return "error"
            End If
        Catch ex As Exception
            WriteErrorLog(ex, "GetSelectedRoomNumber")
            Return "error"
        End Try
    End Function

    ''' <summary>
    ''' Shows a fixed "Cloudbeds Login Required" notification and ignores the response text it
    ''' receives.
    ''' </summary>
    Private Sub _cloudbedsClient_CloudbedsLoginError(response As String)
        Try
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "Cloudbeds Login Required", .MessageType = NotificationMessageType.Error, .Title = "Authentication Error"})
        Catch ex As Exception
            WriteErrorLog(ex, "_cloudbedsClient_CloudbedsLoginError")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the login handler, this one shows the received text itself as the notification
    ''' message.
    ''' </summary>
    Private Sub _cloudbedsClient_AuthenticationError(response As String)
        Try
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = response, .MessageType = NotificationMessageType.Error, .Title = "Authentication Error"})
        Catch ex As Exception
            WriteErrorLog(ex, "_cloudbedsClient_AuthenticationError")
        End Try
    End Sub


    ''' <summary>
    ''' Maps order type ids 2 to 10 to fixed app item ids. Any other id, and any failure, gets the
    ''' same fallback id.
    ''' </summary>
    Private Function AppItemIdFromOrderTypeId(id As Integer) As String
        Try
            Select Case id

                Case 2
                    Return "45897a54-85a6-4fae-ad06-ec52213dae3f" 'cat22
                Case 3
                    Return "f7acd5cc-545d-4c52-b10f-f064f1443626" 'bar22
                Case 4
                    Return "79bfaca8-b4ca-407e-a0bf-5fc1de1abf23" 'restaurant22
                Case 5
                    Return "fa9bd924-9081-4fb0-82fe-4c5fccd1700c" 'pick up22
                Case 6
                    Return "441d36b3-4eb1-4b83-a412-68a1fe737408" 'to go22
                Case 7
                    Return "1a9fb972-106c-4328-820a-1558427aee1a" 'minibar
                Case 8
                    Return "545afebf-3ada-461c-a8a2-44b0aed3373d" 'spa retail
                Case 9
                    Return "2ebd594d-2736-4306-84ed-685789a91db3" 'event
                Case 10
                    Return "b3535aa0-9219-4032-ad85-5c587c901ed3" 'mini store
                Case Else
                    Return "acf8c5fe-f8a7-446b-9f65-66b15fee7ab9" 'websit22

            End Select
        Catch ex As Exception
            WriteErrorLog(ex, "AppItemIdFromOrderTypeId")
            Return "acf8c5fe-f8a7-446b-9f65-66b15fee7ab9"
        End Try
    End Function

End Class
